''' <summary>
''' Asks for a non-teaching post before printing. Load fills the combo, then BadDataOn requires a
''' selection and Print copies its key into PK_Cargo.
''' </summary>
Public Class PreImpressao_Cargos
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim Result As New List(Of String)

        If cmbCargo.SelectedItem Is Nothing Then
            Result.Add("Tem que selecionar um cargo.")
        End If

        Return Result
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.PK_Cargo = cmbCargo.SelectedValue

    End Sub

    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles Me.Load
        PreencheCargos()

    End Sub

    Private Sub PreencheCargos()
        Dim Aux = SessionHelper.GetFromSession
        Dim Service As New InovarServices.EnsinoBasico.ProfessorService()

        Dim Cargos As Dictionary(Of Integer, String)

        ' When the report has no teachers, every post is listed. Otherwise, only posts tied to
        ' those teachers in the session's school year are listed.
        If (Aux.Report.Professores.Count() = 0) Then
            Cargos = Service.Get_ListaActividadesNaoLectivas()
        Else
            Cargos = Service.Get_ListaActividadesNaoLectivas(Aux.Report.Professores.Keys, Aux.AnoLectivo.Inteiro)
        End If

        Dim aux1 = Cargos.ToDataTable()

        ' Key 0 heads the list as the all-posts entry. It counts as a selection, so it passes
        ' BadDataOn.
        aux1.InsertInNewRowAtPosition(0, 0, "<Todos os Cargos>")

        cmbCargo.SetDataSource(aux1, "Key", "Value")

    End Sub

    Public Sub OpcionalMethod(ByVal param As Object()) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
