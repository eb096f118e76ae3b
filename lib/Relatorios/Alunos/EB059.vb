' Layout Relatorios.Alunos.EB059: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB059: the long constructor passes each of its twenty arguments to
    ''' Conteudo.Recebe in declaration order, keyed by parameter name. AddSource, AddSubNivelRows
    ''' and AddSubRow pass rows to Conteudo.AcrescentaDados, and SetCabecalhoDaTabela passes one
    ''' EB013_interface.Formula.Nota to Recebe. The row and header types come from EB013_interface.
    ''' </summary>
    Public Class EB059
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB059"
            DocumentName = "EB059"
        End Sub

        ''' <summary>
        ''' Callers pass these arguments by position. tituloDocente comes before orgaoGestao here
        ''' but after it in EB059_ComFaltasTotais, and both are Strings, so switching layouts
        ''' without reordering the arguments still compiles but exchanges the two values.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As Object, periodoString As String, concatrodapes As String, dT As String, tituloDocente As String, orgaoGestao As String, sombreado As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeData As Boolean, valor15 As Boolean, nomeOrgaoGestao As String, mencoesAgregadas As Boolean, mostraEstatistica As Boolean, valor19 As Boolean, mostraLogoFSE As Boolean)
            Me.New()
            ' New() has already set Name and DocumentName before the first value is handed on.
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "periodoString", periodoString)
            Global.Relatorios.Conteudo.Recebe(Me, "concatrodapes", concatrodapes)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "sombreado", sombreado)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "mencoesAgregadas", mencoesAgregadas)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraEstatistica", mostraEstatistica)
            Global.Relatorios.Conteudo.Recebe(Me, "valor19", valor19)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        ''' <summary>
        ''' AddSource uses the key dt and this method uses valor1, so the two kinds of row reach
        ''' AcrescentaDados under separate keys.
        ''' </summary>
        Public Sub AddSubNivelRows(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Each call hands over a single EB013_interface.Percentagem.
        ''' </summary>
        Public Sub AddSubRow(p As Global.Relatorios.Alunos.EB013_interface.Percentagem)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "p", p)
        End Sub

        ''' <summary>
        ''' Goes through Recebe rather than AcrescentaDados, as a single value under the key f.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(f As Global.Relatorios.Alunos.EB013_interface.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
