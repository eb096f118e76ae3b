' Layout Relatorios.Alunos.EB202: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Defines the Telerik report "EB202", fed in several steps. The long constructor passes each
    ''' of its 23 arguments to Conteudo.Recebe under its own parameter name. Two DataTables arrive
    ''' through AddSource and AddSubNivelSource under different keys. A percentage row type and a
    ''' grade header borrowed from EB031.Formula arrive through AddSubRow, via AcrescentaDados, and
    ''' SetCabecalhoDaTabela, via Recebe. The parameterless constructor always runs first, fixing
    ''' Name and DocumentName.
    ''' </summary>
    Public Class EB202
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB202"
            DocumentName = "EB202"
        End Sub

        ''' <summary>
        ''' Every argument is positional and several share a type, such as the String run
        ''' tituloSecretario to orgaoGestao. Mixing two of them up compiles and sends each value
        ''' under the wrong key.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, nomeperiodo As Object, valor6 As Object, legendaNotas As Object, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, estatistica As Boolean, _ComSombreado As Boolean, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor20 As String, legendaAlinea As Object, _obs As Object, mostraLogoFSE As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeperiodo", nomeperiodo)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "legendaNotas", legendaNotas)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            ' Six Booleans in a row, estatistica to escondeSecretario, then mostraLogoFSE at the
            ' end; callers must keep this order.
            Global.Relatorios.Conteudo.Recebe(Me, "estatistica", estatistica)
            Global.Relatorios.Conteudo.Recebe(Me, "_ComSombreado", _ComSombreado)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor20", valor20)
            Global.Relatorios.Conteudo.Recebe(Me, "legendaAlinea", legendaAlinea)
            Global.Relatorios.Conteudo.Recebe(Me, "_obs", _obs)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        ''' <summary>
        ''' The main table goes under "datasource"; AddSubNivelSource sends a second table under
        ''' "dtNiveis", so the two do not collide.
        ''' </summary>
        Public Sub AddSource(datasource As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "datasource", datasource)
        End Sub

        Public Sub AddSubNivelSource(dtNiveis As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtNiveis", dtNiveis)
        End Sub

        ''' <summary>
        ''' The type comes from the EB031 report namespace; it is appended through AcrescentaDados
        ''' under "_perc".
        ''' </summary>
        Public Sub AddSubRow(_perc As Global.Relatorios.Alunos.EB031.Formula.Percentagem)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "_perc", _perc)
        End Sub

        ''' <summary>
        ''' Unlike AddSubRow, this goes through Recebe, under "_nota".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(_nota As Global.Relatorios.Alunos.EB031.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "_nota", _nota)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
