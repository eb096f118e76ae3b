' Layout Relatorios.Alunos.AN27CR: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Declares no data types of its own; both rows and header are typed as AN27.Formula.Nota.
    ''' </summary>
    Public Class AN27CR
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Both names are set to "AN27CR".
        ''' </summary>
        Public Sub New()
            Name = "AN27CR"
            DocumentName = "AN27CR"
        End Sub

        ''' <summary>
        ''' Passes all 17 parameters to Recebe, each keyed by its own name. Positions 1 to 5, 7 to
        ''' 13 and 15 share names with AN27. Positions 6, 14, 16 and 17 differ, and
        ''' observacoesRelatorio and fazerSubstituicaoDaOpcao are Object.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As Object, legendasComBreaksCPE As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, escondeDiretor As Boolean, escondeDT As Boolean, valor12 As String, valor13 As String, observacoesRelatorio As Object, valor15 As String, colocarCPE As String, fazerSubstituicaoDaOpcao As Object)
            ' Sets Name and DocumentName first, through the parameterless constructor.
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "legendasComBreaksCPE", legendasComBreaksCPE)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "valor12", valor12)
            Global.Relatorios.Conteudo.Recebe(Me, "valor13", valor13)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoesRelatorio", observacoesRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "colocarCPE", colocarCPE)
            Global.Relatorios.Conteudo.Recebe(Me, "fazerSubstituicaoDaOpcao", fazerSubstituicaoDaOpcao)
        End Sub

        ''' <summary>
        ''' Sends the row list through AcrescentaDados under the key "lista", as AN27 does.
        ''' </summary>
        Public Sub AddRows(lista As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN27.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        ''' <summary>
        ''' Takes one Nota as the table header under the key "cabecalhoRelatorio".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalhoRelatorio As Global.Relatorios.Alunos.AN27.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoRelatorio", cabecalhoRelatorio)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
