' Layout family Relatorios.Alunos.EB112: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB112

    ''' <summary>
    ''' Ano, Dia, Mes and Clausulas are Object while the rest are String, so the date parts may be
    ''' given as numbers or as text.
    ''' </summary>
    Public Class Formula

        Public Property Ano As Object
        Public Property CargoDireccao As String
        Public Property Clausulas As Object
        Public Property Curso As String
        Public Property Dia As Object
        Public Property IDRelatorio As String
        Public Property Mes As Object
        Public Property Morada As String
        Public Property NIdentificacao As String
        Public Property NomeAluno As String
        Public Property NomeEscola As String
        Public Property NomePresCE As String
        Public Property TipoIdent As String

        ''' <summary>One clause of the contract: its number, title and text.</summary>
        Public Class Clausula
            ''' <summary>
            ''' Integer, so a clause whose number is never set holds 0.
            ''' </summary>
            Public Property Numero As Integer
            Public Property Clausula As String
            Public Property Texto As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB112"
            DocumentName = "EB112"
        End Sub

        ''' <summary>
        ''' Only route for data into this report, since it has no constructor that takes values; the
        ''' whole Formula goes to Recebe under "formula".
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB112.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
