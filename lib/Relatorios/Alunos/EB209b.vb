' Layout Relatorios.Alunos.EB209b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB209b
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB209b"
            DocumentName = "EB209b"
        End Sub

        Public Sub New(ctr As Global.Relatorios.Alunos.EB209b.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "ctr", ctr)
        End Sub

        Public Sub setToCabecalho(hdr As Global.Relatorios.Alunos.EB209b.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "hdr", hdr)
        End Sub

        Public Sub setToReport(dados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209b.Dados))
            Global.Relatorios.Conteudo.Recebe(Me, "dados", dados)
        End Sub

        Public Class Cabecalho
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property NomeDisciplina As Object
            Public Property Turma As String
        End Class

        Public Class Dados

            Public Property Acomodacao As Object
            Public Property Grupo As Object
            Public Property GrupoMedida As Object
            Public Property Total As Integer
        End Class
    End Class

End Namespace
