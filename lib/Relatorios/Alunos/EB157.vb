' Layout Relatorios.Alunos.EB157: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB157
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB157"
            DocumentName = "EB157"
        End Sub

        ''' <summary>
        ''' Takes Object, not the nested Construtor, so the type isn't checked. After the names are
        ''' set, it goes to Conteudo.Recebe under "construtor".
        ''' </summary>
        Public Sub New(construtor As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        ''' <summary>
        ''' Dia, Hora and Turma are Object; AnoLetivo and IDRelatorio are strings.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Dia As Object
            Public Property Hora As Object
            Public Property IDRelatorio As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
