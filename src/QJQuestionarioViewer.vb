Imports GalmelioDal
Imports GalmelioDal.QFramework
Imports GalmelioDal.QuestionariosCommonObjects

Public Class QJQuestionarioViewer
    Inherits GalmelioMais.Core.Web.FormBase

    Public Sub PopulateForm(ByVal q As QQuestionario)
        Me.Text = "PRÉ-VISUALIZAR QUESTIONÁRIO"

        ' An empty answer set, so the questionnaire is shown with no answers.
        Dim qSeccao As New QQuestionarioRespostas
        viewer.PopulateForm(q, qSeccao, False)
    End Sub
End Class
