' Layout Relatorios.Alunos.AN27_2021: the report view of the Angolan class sheets of 2021 (AO_27a_2021, AO_27b_2021),
' with the parameters and rows (Relatorios.Formula.Nota) that its callers give it; the same as AN27_2025's.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Rows and header are typed Relatorios.Formula.Nota, a different type from AN27.Formula.Nota,
    ''' so lists built for AN27 or AN27CR are not accepted here.
    ''' </summary>
    Public Class AN27_2021
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Both names are set to "AN27_2021".
        ''' </summary>
        Public Sub New()
            Name = "AN27_2021"
            DocumentName = "AN27_2021"
        End Sub

        ''' <summary>
        ''' Passes 16 parameters to Recebe, each under its own name. observacaoTurma at position 14
        ''' is Object, and the final parameter is a Boolean.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As Object, infoRodape As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, escondeDiretor As Boolean, escondeDT As Boolean, valor12 As String, valor13 As String, observacaoTurma As Object, valor15 As String, autorizaCurso9classesMESCIES30042021 As Boolean)
            ' Chains first so the names are set before any value is handed over.
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "infoRodape", infoRodape)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "valor12", valor12)
            Global.Relatorios.Conteudo.Recebe(Me, "valor13", valor13)
            Global.Relatorios.Conteudo.Recebe(Me, "observacaoTurma", observacaoTurma)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "autorizaCurso9classesMESCIES30042021", autorizaCurso9classesMESCIES30042021)
        End Sub

        ''' <summary>
        ''' Rows go through AcrescentaDados under the key "lista".
        ''' </summary>
        Public Sub AddRows(lista As System.Collections.Generic.List(Of Global.Relatorios.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        ''' <summary>
        ''' The single header Nota goes to Recebe under the key "cabecalhoRelatorio".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalhoRelatorio As Global.Relatorios.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoRelatorio", cabecalhoRelatorio)
        End Sub

        Public Sub SetToReport()
        End Sub

    End Class

End Namespace
