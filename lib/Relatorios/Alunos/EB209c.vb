' Layout Relatorios.Alunos.EB209c: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB209c
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB209c"
            DocumentName = "EB209c"
        End Sub

        Public Sub New(ctr As Global.Relatorios.Alunos.EB209c.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "ctr", ctr)
        End Sub

        Public Sub setToCabecalho(cabecalho As Global.Relatorios.Alunos.EB209c.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        Public Sub setToReport(lDados As Global.Relatorios.Alunos.EB209c.Dados, totalByAcomodacao As System.Collections.Generic.Dictionary(Of String, Global.Relatorios.Alunos.EB209c.Totais))
            Global.Relatorios.Conteudo.Recebe(Me, "lDados", lDados)
            Global.Relatorios.Conteudo.Recebe(Me, "totalByAcomodacao", totalByAcomodacao)
        End Sub

        Public Class Acomodacao

            Public Property Acomodacao As Object
            Public Property TotaisDisciplinas As Global.Relatorios.Alunos.EB209c.Totais
        End Class

        Public Class Cabecalho
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property Turma As String
        End Class

        Public Class Dados

            Public Property Dados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209c.DadosAcomodacoes) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209c.DadosAcomodacoes)
            Public Property TotaisAgrupados As Global.Relatorios.Alunos.EB209c.Totais
        End Class

        Public Class DadosAcomodacoes

            Public Property Acomodacoes As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209c.Acomodacao)
            Public Property Grupo As Object
            Public Property GrupoMedida As Object
            Public Property TotaisAgrupados As Global.Relatorios.Alunos.EB209c.Totais
        End Class

        Public Class Totais

            Public Property Total As Integer
        End Class
    End Class

End Namespace
