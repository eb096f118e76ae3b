' Layout Relatorios.Alunos.EB076: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB076 layout, with its nested Construtor and Formula.
    ''' </summary>
    Public Class EB076
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB076"
            DocumentName = "EB076"
        End Sub

        ''' <summary>
        ''' The Construtor goes to Recebe under "cst".
        ''' </summary>
        Public Sub New(cst As Global.Relatorios.Alunos.EB076.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cst", cst)
        End Sub

        ''' <summary>
        ''' Takes an untyped Object, so any value, Nothing included, compiles and reaches Recebe
        ''' under "dados".
        ''' </summary>
        Public Sub SetToReport(dados As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "dados", dados)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
        End Class

        ''' <summary>
        ''' Four text fields, each Nothing until set.
        ''' </summary>
        Public Class Formula

            Public Property Turma As String
            Public Property DirectorTurma As String
            Public Property DiaSemana As String
            Public Property Hora As String
        End Class
    End Class

End Namespace
