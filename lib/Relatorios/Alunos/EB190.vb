' Layout family Relatorios.Alunos.EB190: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB190

    ''' <summary>
    ''' Defines the Telerik report "EB190", with its row type nested inside it. SetToReport passes a
    ''' typed list of those rows to Conteudo.Recebe under "l".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB190"
            DocumentName = "EB190"
        End Sub

        Public Sub SetToReport(l As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB190.Relatorio.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "l", l)
        End Sub

        Public Class Formula

            Public Property CodPostal As Object
            Public Property Localidade As Object
            Public Property Morada As Object
            Public Property Nome As String
            ''' <summary>
            ''' Integer, so a row with no Processo set reads as 0.
            ''' </summary>
            Public Property Processo As Integer
            Public Property Turma As String
        End Class
    End Class

End Namespace
