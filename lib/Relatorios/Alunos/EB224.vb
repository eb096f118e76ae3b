' Layout family Relatorios.Alunos.EB224: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB224

    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property Curso As Object
        Public Property DiretorTurma As Object
        ''' <summary>
        ''' SemanaDe and SemanaAte are plain strings, so nothing here checks that they parse as
        ''' dates or that one comes before the other.
        ''' </summary>
        Public Property SemanaAte As String
        Public Property SemanaDe As String
        Public Property Turma As Object
    End Class

    Public Class Linha

        Public Property Dia As Object
        ''' <summary>
        ''' Starts as an empty List(Of Object), so days can be added at once. The single Dia
        ''' property beside it is Object and starts as Nothing.
        ''' </summary>
        Public Property Dias As System.Collections.Generic.List(Of Object) = New System.Collections.Generic.List(Of Object)
        Public Property Grau As Object
        Public Property IdAluno As Object
        Public Property IdInstrumento As Object
        Public Property IdProfessorInstrumento As Object
        Public Property NomeAluno As Object
        Public Property NomeInstrumento As Object
        Public Property NomeProfessorInstrumento As Object
        Public Property NumeroAluno As Object
    End Class

    ''' <summary>
    ''' Named "EB224" whatever isEB226 holds. The constructor passes eB224Data,
    ''' nomeReduzidoRelatorio and isEB226 under keys equal to their names, but never changes Name or
    ''' DocumentName.
    ''' </summary>
    Public Class RelatorioEB224
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB224"
            DocumentName = "EB224"
        End Sub

        Public Sub New(eB224Data As Global.Relatorios.Alunos.EB224.Construtor, nomeReduzidoRelatorio As String, isEB226 As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "eB224Data", eB224Data)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "isEB226", isEB226)
        End Sub
    End Class

End Namespace
