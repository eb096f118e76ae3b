' Layout Relatorios.Alunos.AN15: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class AN15
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN15"
            DocumentName = "AN15"
        End Sub

        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, _NTrimestre As String, valor6 As Object, valor7 As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor18 As String, valor19 As String, obs_ As String, valor21 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "_NTrimestre", _NTrimestre)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "valor7", valor7)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor18", valor18)
            Global.Relatorios.Conteudo.Recebe(Me, "valor19", valor19)
            Global.Relatorios.Conteudo.Recebe(Me, "obs_", obs_)
            Global.Relatorios.Conteudo.Recebe(Me, "valor21", valor21)
        End Sub

        Public Sub AddRows(listN4 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN15.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "listN4", listN4)
        End Sub

        Public Sub SetCabecalhoDaTabela(notaCabecalho As Global.Relatorios.Alunos.AN15.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "notaCabecalho", notaCabecalho)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            Public Class Nota

                Public Property Averbamentos As String
                Public Property Nome As String
                Public Property Num_Matricula As Integer
            End Class
        End Class
    End Class

End Namespace
