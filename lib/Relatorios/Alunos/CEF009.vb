' Layout family Relatorios.Alunos.CEF009: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.CEF009

    ''' <summary>
    ''' Header values: AnoLetivo and IDRelatorio are String, while NomeAluno, NomeEmpresa and Turma
    ''' are Object.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
        Public Property NomeAluno As Object
        Public Property NomeEmpresa As Object
        Public Property Turma As Object
    End Class

    ''' <summary>
    ''' Row type with a single Object member.
    ''' </summary>
    Public Class Formula

        Public Property FK_MatriculaAlunoCEFECT As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "CEF009"
            DocumentName = "CEF009"
        End Sub

        ''' <summary>
        ''' Passes the Construtor to Recebe under "dadosRelatorio" once Me.New() has set the names.
        ''' </summary>
        Public Sub New(dadosRelatorio As Global.Relatorios.Alunos.CEF009.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosRelatorio", dadosRelatorio)
        End Sub

        ''' <summary>
        ''' Takes any IEnumerable of Formula, a List or an array alike, and passes it on under
        ''' "valor1" without enumerating it here.
        ''' </summary>
        Public Sub AddSource(valor1 As System.Collections.Generic.IEnumerable(Of Global.Relatorios.Alunos.CEF009.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
