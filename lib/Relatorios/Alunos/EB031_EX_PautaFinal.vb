' Layout Relatorios.Alunos.EB031_EX_PautaFinal: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB031_EX_PautaFinal
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB031_EX_PautaFinal"
            DocumentName = "EB031_EX_PautaFinal"
        End Sub

        Public Sub New(nomeReduzidoRelatorio As String, anoLectivoTexto As String, valor3 As Object, valor4 As Object, nomePeriodo As String, valor6 As Object, legendaNotas As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, valor14 As Boolean, valor15 As Boolean, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor20 As String, valor21 As String, alineas As String, observacoes As Object, mostraLogoFSE As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "anoLectivoTexto", anoLectivoTexto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "nomePeriodo", nomePeriodo)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "legendaNotas", legendaNotas)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "valor14", valor14)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor20", valor20)
            Global.Relatorios.Conteudo.Recebe(Me, "valor21", valor21)
            Global.Relatorios.Conteudo.Recebe(Me, "alineas", alineas)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoes", observacoes)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        Public Sub AddSource(res As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "res", res)
        End Sub

        Public Sub AddSubNivelSource(dtNiveis As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtNiveis", dtNiveis)
        End Sub

        Public Sub AddSubRow(percentagens As Global.Relatorios.Alunos.EB031_EX_PautaFinal.Formula.Percentagem)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "percentagens", percentagens)
        End Sub

        Public Sub SetCabecalhoDaTabela(nota As Global.Relatorios.Alunos.EB031_EX_PautaFinal.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "nota", nota)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            Public Class Nota
            End Class

            Public Class Percentagem
            End Class
        End Class
    End Class

End Namespace
