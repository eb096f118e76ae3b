' Layout Relatorios.Alunos.AN27: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class AN27
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN27"
            DocumentName = "AN27"
        End Sub

        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As Object, legenda_tipo_altas As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, escondeDiretor As Boolean, escondeDT As Boolean, valor12 As String, valor13 As String, obs As String, valor15 As String, cpe_header As String, isExame As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "legenda_tipo_altas", legenda_tipo_altas)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "valor12", valor12)
            Global.Relatorios.Conteudo.Recebe(Me, "valor13", valor13)
            Global.Relatorios.Conteudo.Recebe(Me, "obs", obs)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "cpe_header", cpe_header)
            Global.Relatorios.Conteudo.Recebe(Me, "isExame", isExame)
        End Sub

        Public Sub AddRows(lista As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN27.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        Public Sub SetCabecalhoDaTabela(cabecalhoRelatorio As Global.Relatorios.Alunos.AN27.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoRelatorio", cabecalhoRelatorio)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            Public Class Nota

                Public Property Averbamentos As String
                Public Property Nome As String
                Public Property Num_Matricula As String
            End Class
        End Class
    End Class

End Namespace
