' Layout family Relatorios.Alunos.S003: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.S003

    Public Class Formula

        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property AssinaturaDT As String
        Public Property AssinaturaOrgaoGestao As String
        Public Property AssinaturaSecretario As String
        Public Property ComFaltas As Boolean
        Public Property ComSombreado As Boolean
        Public Property DTNome As String
        Public Property Escola As Object
        Public Property EscondeData As Boolean
        Public Property EsconderDT As Boolean
        Public Property EsconderOrgaoGestao As Boolean
        Public Property EsconderSecretario As Boolean
        Public Property IDRelatorio As String
        Public Property Legenda As String
        Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.S003.Formula.Dados)
        Public Property MostraEstatistica As Boolean
        Public Property MostraLinhas As Boolean
        Public Property Niveis As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB031.Formula.Nivel)
        Public Property NomeCurso As String
        Public Property OrgaoGestao As String
        Public Property Periodo As String
        Public Property Secretario As String
        Public Property Turma As String

        Public Class Dados

            Public Property Averbamentos As Object
            Public Property NMatricula As Object
            Public Property NProcesso As Object
            Public Property Nome As Object
            Public Property Pat As Integer
            Public Property TxtProva As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S003"
            DocumentName = "S003"
        End Sub

        Public Sub New(tipo As Global.Relatorios.Alunos.S003.TipoRelatorio, mostraLogoFSE As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "tipo", tipo)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        Public Sub SetToReport(formula As Global.Relatorios.Alunos.S003.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

    Public Enum TipoRelatorio
        naoFinalAlineas
        naoefinal
        paraFinalCienciasComAlineas
        paraFinalCienciasSemAlineas
        paraFinalComAlineas
        paraFinalSemAlineas
    End Enum

End Namespace
