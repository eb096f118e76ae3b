' Layout family Relatorios.Alunos.EB023: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB023

    ''' <summary>
    ''' Shared with EB023A, whose constructor takes this same type.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
    End Class

    ''' <summary>
    ''' One row per entry in the list. Nothing here keeps Rapazes plus Raparigas equal to
    ''' NumeroAlunos, or NumeroAlunosActivos within NumeroAlunos, and each count defaults to 0.
    ''' </summary>
    Public Class Formula

        Public Property Ano As String
        Public Property Turma As String
        Public Property DirectorTurma As String
        Public Property NumeroAlunos As Integer
        Public Property NumeroAlunosActivos As Integer
        Public Property Rapazes As Integer
        Public Property Raparigas As Integer
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB023"
            DocumentName = "EB023"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB023.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' Passes the list to Conteudo.Recebe under the key "items", the same key EB023A uses.
        ''' </summary>
        Public Sub SetToReport(items As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB023.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "items", items)
        End Sub
    End Class

End Namespace
