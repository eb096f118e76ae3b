' Layout Relatorios.Alunos.AN27_2025: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class AN27_2025
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN27_2025"
            DocumentName = "AN27_2025"
        End Sub

        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As Object, legendasComBreaks As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, escondeDiretor As Boolean, escondeDT As Boolean, valor12 As String, valor13 As String, observacoesRelatorio As Object, valor15 As String, declerou As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "legendasComBreaks", legendasComBreaks)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "valor12", valor12)
            Global.Relatorios.Conteudo.Recebe(Me, "valor13", valor13)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoesRelatorio", observacoesRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "declerou", declerou)
        End Sub

        Public Sub AddRows(lista As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN27_2025.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        Public Sub SetCabecalhoDaTabela(cabecalhoRelatorio As Global.Relatorios.Alunos.AN27_2025.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoRelatorio", cabecalhoRelatorio)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            Public Class Nota

                Public Property Averbamentos As String
                Public Property Nome As Object
                Public Property Num_Matricula As Object
            End Class
        End Class
    End Class

End Namespace
