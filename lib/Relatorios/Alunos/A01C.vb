' Layout family Relatorios.Alunos.A01C: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.A01C

    Public Class Construtor

        ''' <summary>
        ''' Construtor holds the report's header values, all typed String; Formula inherits it, so
        ''' one Formula object carries both these header fields and the rows that SetToReport hands
        ''' over.
        ''' </summary>
        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
        Public Property NomeEscola As String
        Public Property Periodo As String
        Public Property Turma As String
    End Class

    ''' <summary>
    ''' Formula adds the rows and three flags to the inherited header fields, so callers fill a
    ''' single object rather than a separate header and body.
    ''' </summary>
    Public Class Formula
        Inherits Global.Relatorios.Alunos.A01C.Construtor

        Public Property NotasAluno As System.Collections.Generic.List(Of Global.Relatorios.Alunos.A01C.Formula.Notas)
        ''' <summary>
        ''' The three TemMAisde flags are independent Booleans set by the caller; nothing here
        ''' derives them from NotasAluno or keeps them consistent, so TemMAisde12Disciplinas can be
        ''' True while TemMAisde8Disciplinas stays False.
        ''' </summary>
        Public Property TemMAisde6Disciplinas As Boolean
        Public Property TemMAisde8Disciplinas As Boolean
        Public Property TemMAisde12Disciplinas As Boolean

        ''' <summary>
        ''' Each Notas item is one student row, with 16 DisciplinaN slots plus three identity
        ''' columns, all typed Object, so a slot accepts a number, text or Nothing with no type
        ''' check when it is filled.
        ''' </summary>
        Public Class Notas

            Public Property Disciplina1 As Object
            Public Property Disciplina2 As Object
            Public Property Disciplina3 As Object
            Public Property Disciplina4 As Object
            Public Property Disciplina5 As Object
            Public Property Disciplina6 As Object
            Public Property Disciplina7 As Object
            Public Property Disciplina8 As Object
            Public Property Disciplina9 As Object
            Public Property Disciplina10 As Object
            Public Property Disciplina11 As Object
            Public Property Disciplina12 As Object
            Public Property Disciplina13 As Object
            Public Property Disciplina14 As Object
            Public Property Disciplina15 As Object
            Public Property Disciplina16 As Object
            Public Property NomeAluno As Object
            Public Property NumeroMatricula As Object
            Public Property NumeroProcesso As Object
        End Class
    End Class

    Public Class RelatorioA01C
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Both constructors give the report the same Name and DocumentName, "A01C".
        ''' </summary>
        Public Sub New()
            Name = "A01C"
            DocumentName = "A01C"
        End Sub

        ''' <summary>
        ''' Me.New() runs first, so Name and DocumentName are already set when Recebe receives this
        ''' report with the key "organizacao".
        ''' </summary>
        Public Sub New(organizacao As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "organizacao", organizacao)
        End Sub

        ''' <summary>
        ''' The Formula reaches Recebe under the literal key "f"; the key is a string and not tied
        ''' to the parameter, so renaming f leaves the key unchanged.
        ''' </summary>
        Public Sub SetToReport(f As Global.Relatorios.Alunos.A01C.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub
    End Class

End Namespace
