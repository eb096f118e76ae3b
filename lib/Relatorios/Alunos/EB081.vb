' Layout family Relatorios.Alunos.EB081: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB081

    ''' <summary>
    ''' Fields come in pairs suffixed 1 and 2 (NomeAluno1 and NomeAluno2, Foto1 and Foto2,
    ''' Num_Processo1 and Num_Processo2, Turma1 and Turma2), so one instance carries two sets of the
    ''' same details. Ano and Turma are Object; the photos are System.Drawing.Image.
    ''' </summary>
    Public Class Formula

        Public Property Ano As Object
        Public Property AnoLetivo As String
        Public Property Autorizacao1 As String
        Public Property Autorizacao2 As String
        Public Property Data As String
        Public Property Escola As String
        Public Property Foto1 As System.Drawing.Image
        Public Property Foto2 As System.Drawing.Image
        Public Property Localidade As String
        Public Property NomeAluno1 As String
        Public Property NomeAluno2 As String
        Public Property Num_Processo1 As String
        Public Property Num_Processo2 As String
        Public Property Turma As Object
        Public Property Turma1 As String
        Public Property Turma2 As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Sets Name and DocumentName to "EB081". This class has no constructor that takes data, so
        ''' all data comes through AddSource.
        ''' </summary>
        Public Sub New()
            Name = "EB081"
            DocumentName = "EB081"
        End Sub

        ''' <summary>
        ''' The only typed entry point for data. The Formula goes to AcrescentaDados under the key
        ''' "formula1".
        ''' </summary>
        Public Sub AddSource(formula1 As Global.Relatorios.Alunos.EB081.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formula1", formula1)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
