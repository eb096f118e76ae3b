' Previews a questionnaire by passing it to the embedded viewer together with a new, empty
' response set.
Imports InovarDal
Imports InovarDal.QFramework
Imports InovarDal.QuestionariosCommonObjects

Public Class QJQuestionarioViewer
    Inherits InovarMais.Core.Web.FormBase

    Public Sub PopulateForm(ByVal q As QQuestionario)
        Me.Text = "PRÉ-VISUALIZAR QUESTIONÁRIO"

        Dim qSeccao As New QQuestionarioRespostas
        viewer.PopulateForm(q, qSeccao, False)
    End Sub
End Class
