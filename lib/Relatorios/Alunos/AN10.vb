' Layout Relatorios.Alunos.AN10: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class AN10
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN10"
            DocumentName = "AN10"
        End Sub

        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As String, valor6 As Object, valor7 As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, _ComSombreado As Boolean, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor19 As String, valor20 As String, observacoes As Object, valor22 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "valor7", valor7)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "_ComSombreado", _ComSombreado)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor19", valor19)
            Global.Relatorios.Conteudo.Recebe(Me, "valor20", valor20)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoes", observacoes)
            Global.Relatorios.Conteudo.Recebe(Me, "valor22", valor22)
        End Sub

        Public Sub AddRows(rows As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN10.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "rows", rows)
        End Sub

        Public Sub SetCabecalhoDaTabela(cabecalho As Global.Relatorios.Alunos.AN10.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            Public Class Nota

                Public Property Averbamentos As Object
                Public Property Nome As Object
                Public Property Num_Matricula As Object
            End Class
        End Class
    End Class

End Namespace
