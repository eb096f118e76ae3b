''' <summary>
''' Collects the questionnaire choice for a report before it is printed. Load fills the combo with a
''' blank first row, then one row per questionnaire of the session's school year, labelled as title
''' plus level. Load must therefore run before BadDataOn or Print read the selection. BadDataOn
''' rejects the blank choice only when the report has no enrolment, and Print passes the chosen key
''' on in IdQuestionarioRMAT.
''' </summary>
Public Class PreImpressao_BoletimRMAT
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim Result As New List(Of String)
        Dim Aux = SessionHelper.GetFromSession()

        ' An enrolment key of 0 together with the blank first row, whose key is an empty string,
        ' is the only rejected case; an enrolled student may leave the choice blank.
        If (Aux.Report.FK_Matricula = 0 And cmbQuestionario.SelectedValue = "") Then
            Result.Add("O aluno selecionado não se encontra matriculado, pelo que tem de ser escolhido o boletim específico pretendido.")
        End If

        Return Result
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' When the blank row is selected, this passes an empty id.
        opcoes.IdQuestionarioRMAT = cmbQuestionario.SelectedValue
    End Sub

    Public Sub OpcionalMethod(ByVal param As Object()) Implements ImPrePrintable.OpcionalMethod
    End Sub

    Private Sub PreImpressao_BoletimRMAT_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Questionarios = (New InovarServices.QRenovacaoService).GetQuestionarios(SessionHelper.GetFromSession.AnoLectivo.Inteiro)

        Dim TableSource As New DataTable()
        TableSource.SetStructure(Of String, String)()
        ' This blank row comes first, so it is the default selection until the user picks a
        ' questionnaire.
        TableSource.Rows.Add("", "")

        For Each Quest In Questionarios
            TableSource.Rows.Add(Quest.ID, Quest.Titulo + " (" + Quest.NivelTxt + ")")
        Next

        cmbQuestionario.SetDataSource(TableSource, "Key", "Value")

    End Sub
End Class
