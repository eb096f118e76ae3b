' Members of the layouts of EB004, EB008, EB009, EB014, EB078, EB085, EB086 and EB095 that their callers fill (rows from the class lists and the hours maps).

Namespace Relatorios.Alunos.EB004

    Partial Public Class Formula
        Public Property NMatricula As String
        Public Property NomeAluno As String
        Public Property AnoLetivo As String
        Public Property Idade As Integer
        Public Property DataNascimento As String
    End Class

End Namespace

Namespace Relatorios.Alunos

    Partial Public Class EB009

        Partial Public Class Formula
            Public Property NumMatricula As Integer
            Public Property Nome As String
            Public Property Ano As String
            Public Property DataNascimento As String
        End Class

    End Class

    Partial Public Class EB085

        Partial Public Class Formula
            Public Property Nome As String
            Public Property NomeAluno As String
            Public Property Total As Double
            Public Property DisAReceber As String
            Public Property NumeroHorasMinimoDia As Integer
        End Class

    End Class

    Partial Public Class EB086

        ''' <summary>One row of the hours taught in a class: teacher, subject, the hours of each school month and the total.</summary>
        Public Class Formula
            Public Property Docente As String
            Public Property Disciplina As String
            Public Property setm As Double
            Public Property out As Double
            Public Property nov As Double
            Public Property dez As Double
            Public Property jan As Double
            Public Property fev As Double
            Public Property mar As Double
            Public Property abr As Double
            Public Property mai As Double
            Public Property jun As Double
            Public Property jul As Double
            Public Property Total As Double
        End Class

    End Class

End Namespace

Namespace Relatorios.Alunos.EB008

    Partial Public Class Construtor
        ''' <summary>The legend of the guardians' frameworks (code, description).</summary>
        Public Property LegendaEnquadramento As New List(Of Global.Relatorios.Profissional.SubLegenda.Legenda)
        ''' <summary>The legend of the consents the guardian holds (code, description).</summary>
        Public Property LegendaConsentimento As New List(Of Global.Relatorios.Profissional.SubLegenda.Legenda)
    End Class

End Namespace

Namespace Relatorios.Alunos.EB014

    Partial Public Class Formula
        ''' <summary>One subject of the student's record: its grades of each term and its absences.</summary>
        Public Class Avaliacao
            Public Property Disciplina As String
            Public Property Abreviatura As String
            Public Property Nota_PrimeiroPeriodo As String
            Public Property Nota_SegundoPeriodo As String
            Public Property Nota_TerceiroPeriodo As String
            Public Property FaltasJustificadas As Integer
            Public Property FaltasInjustificadas As Integer
        End Class
    End Class

End Namespace

Namespace Relatorios.Alunos

    Partial Public Class EB078

        ''' <summary>One student of the list: process number and name.</summary>
        Public Class Formula
            Public Property Processo As String
            Public Property Nome As String
        End Class

    End Class

End Namespace

Namespace Relatorios.Alunos.EB095

    ''' <summary>One subject of the student's record: its grade (number and words), the school year and its school year of study.</summary>
    Public Class Formula
        Public Property Disciplina As String
        Public Property Nota As String
        Public Property NotaExtenso As String
        Public Property Ano As String
        Public Property AnoLectivo As Integer
    End Class

End Namespace
