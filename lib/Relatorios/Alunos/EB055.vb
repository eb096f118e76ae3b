' Layout Relatorios.Alunos.EB055: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB055: the constructor passes a Construtor with AnoLetivo and IDRelatorio
    ''' to Conteudo.Recebe, and AddSource passes one Formula per call to Conteudo.AcrescentaDados
    ''' under the key valor1.
    ''' </summary>
    Public Class EB055
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB055"
            DocumentName = "EB055"
        End Sub

        Public Sub New(_Construtor As Global.Relatorios.Alunos.EB055.Construtor)
            Me.New()
            ' The key keeps the leading underscore of the parameter name, _Construtor, unlike the
            ' construtor key that EB054 uses.
            Global.Relatorios.Conteudo.Recebe(Me, "_Construtor", _Construtor)
        End Sub

        Public Sub AddSource(valor1 As Global.Relatorios.Alunos.EB055.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
        End Class

        Public Class Formula

            Public Property Data As String
            Public Property Disciplina As String
            Public Property Docente As String
            ''' <summary>
            ''' FaltasAlunos is a String, so it takes text the caller has already formatted.
            ''' </summary>
            Public Property FaltasAlunos As String
            Public Property NumSumario As Integer
            Public Property Tempo As String
            Public Property TextoSumario As String
        End Class
    End Class

End Namespace
