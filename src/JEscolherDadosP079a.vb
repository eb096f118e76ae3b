' Lets the user pick a day, an hour and a subject from the recovery exam calendar of the school's
' active recovery period, then hands the choice to a callback set by the caller. PopulateForm must
' be called first: it loads the active period into Epoca and fills the day list. Choosing a day
' fills the hours, and choosing an hour fills the subjects. Each combo's Tag remembers the last
' value handled, so repeated change events are ignored, and Inicio silences the handlers while the
' form is being filled. The print button checks all three selections, closes the form and invokes
' PodeImprimir.
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports Gizmox.WebGUI.Forms

Public Class JEscolherDadosP079a
    Dim sEpRecup As New ProvasRecuperacaoService
    ''' <summary>
    ''' Active recovery period set by PopulateForm; every fill method reads its key, so none of them
    ''' can run before it.
    ''' </summary>
    Dim Epoca As DTOEpocasRecuperacao = Nothing
    ''' <summary>
    ''' True while PopulateForm fills the day list, making both change handlers exit early.
    ''' </summary>
    Dim Inicio As Boolean = True

    ''' <summary>
    ''' Receives day, hour, subject IDs, subject display text and the Word checkbox; when left
    ''' Nothing the button only closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of String, String, List(Of Integer), String, Boolean)

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If cmbDia.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o dia", "Impressões")
            Exit Sub
        End If
        If cmbHora.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou a hora", "Impressões")
            Exit Sub
        End If
        If cmbDisciplina.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou a disciplina", "Impressões")
            Exit Sub
        End If

        Dim L As New List(Of Integer)
        ' The selected value is the whole list of IDs that PreencheDisciplinas grouped under the
        ' chosen subject name.
        L = cmbDisciplina.SelectedValue
        Dim sDia As String = cmbDia.SelectedValue
        Dim sHora As String = cmbHora.SelectedValue
        Dim sDisciplina As String = cmbDisciplina.GetItemText(cmbDisciplina.SelectedItem)
        Dim bWord As Boolean = chkWord.Checked

        ' Every value was copied into locals above because the form is released here, before the
        ' callback runs.
        Me.Dispose()
        Me.Close()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(sDia, sHora, L, sDisciplina, bWord)
        End If
    End Sub
    Public Sub PopulateForm()
        Dim S As SessionHelper = SessionHelper.GetFromSession
        Dim A As ApplicationHelper = ApplicationHelper.GetFromApplication
        Cursor = Cursors.WaitCursor

        Inicio = True
        Epoca = sEpRecup.DaEpocaRecuperacaoActiva(A.Escola.ID, S.AnoLectivoProfissional.AnoLectivoInteiro)
        PreencheDias()
        Inicio = False

        Cursor = Cursors.Default
    End Sub
    Private Sub PreencheDias()
        Dim Dati As New DataTable
        Dati.Columns.Add("IDDia", System.Type.GetType("System.String"))
        Dati.Columns.Add("Dia", System.Type.GetType("System.String"))
        Dati.AcceptChanges()

        Dim Lista As List(Of String) = sEpRecup.DAListaDatasCalendarioProvaRecuperacao(Epoca.PK_EpocaRecuperacao)
        For i = 0 To Lista.Count - 1
            Dati.Rows.Add(Lista(i), Lista(i))
            Dati.AcceptChanges()
        Next

        Gui.FillCombo(cmbDia, Dati, "Dia", "IDDia")
        ' Resetting Tag to "-1" makes the first real day selection differ from the remembered
        ' value, so the handler reacts to it.
        cmbDia.Tag = "-1"
        cmbDia.SelectedItem = Nothing
    End Sub
    Private Sub PreencheHoras()
        ' A new day invalidates the previous subject choice and hour list, so both are cleared
        ' before refilling.
        cmbDisciplina.SelectedItem = Nothing
        cmbHora.DataSource = Nothing
        cmbHora.Items.Clear()
        If cmbDia.SelectedItem IsNot Nothing Then
            Cursor = Cursors.WaitCursor
            Dim mDia As Date = Utils.CDateMinha(cmbDia.SelectedValue)
            Dim Dati As New DataTable
            Dati.Columns.Add("IDHora", System.Type.GetType("System.String"))
            Dati.Columns.Add("Hora", System.Type.GetType("System.String"))
            Dati.AcceptChanges()
            Dim Lista As List(Of String) = sEpRecup.GetListaHorasCalendarioProvaRecuperacao(Epoca.PK_EpocaRecuperacao, mDia)
            For i = 0 To Lista.Count - 1
                If Trim(Lista(i)) <> "" Then
                    Dati.Rows.Add(Lista(i), Lista(i))
                Else
                    ' A blank hour from the service is shown as "<Sem Hora>" but keeps an empty
                    ' value, and that empty value is then passed as the hour when loading
                    ' subjects.
                    Dati.Rows.Add("", "<Sem Hora>")
                End If
                Dati.AcceptChanges()
            Next
            Gui.FillCombo(cmbHora, Dati, "Hora", "IDHora")
            cmbHora.SelectedItem = Nothing
            cmbHora.Tag = "-1"
            Cursor = Cursors.Default
        End If
    End Sub
    Private Sub PreencheDisciplinas()
        cmbDisciplina.DataSource = Nothing
        cmbDisciplina.Items.Clear()
        If cmbDia.SelectedItem IsNot Nothing Then
            Dim mDia As Date = Utils.CDateMinha(cmbDia.SelectedValue)
            If cmbHora.SelectedItem IsNot Nothing Then
                Dim mHora As String = cmbHora.SelectedValue
                Cursor = Cursors.WaitCursor
                Dim Dati As New DataTable
                Dati.Columns.Add("Disciplina", System.Type.GetType("System.String"))
                Dati.Columns.Add("IDDisciplina", System.Type.GetType("System.Collections.Generic.List`1[System.Int32]"))
                Dati.AcceptChanges()
                Dim Lista As Dictionary(Of Integer, String) = sEpRecup.DaListaDisciplinasCalendarioEpocaRecuperacao(Epoca.PK_EpocaRecuperacao, mDia, mHora)

                ' Groups IDs by subject name so each name appears once, e.g. 12→"A", 15→"A",
                ' 20→"B" gives rows "A" with [12, 15] and "B" with [20].
                Dim nova As New Dictionary(Of String, List(Of Integer))
                For Each K As Integer In Lista.Keys
                    If nova.ContainsKey(Lista(K)) = False Then
                        nova.Add(Lista(K), New List(Of Integer))
                    End If
                    nova(Lista(K)).Add(K)
                Next
                For Each k As String In nova.Keys
                    Dati.Rows.Add(k, nova(k))
                    Dati.AcceptChanges()
                Next
                Gui.FillCombo(cmbDisciplina, Dati, "Disciplina", "IDDisciplina")
                cmbDisciplina.SelectedItem = Nothing
                cmbDisciplina.Tag = -1
                Cursor = Cursors.Default
            End If
        End If

    End Sub
    Private Sub cmbDia_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbDia.SelectedValueChanged
        If Inicio = True Or cmbDia.SelectedItem Is Nothing Then Exit Sub
        ' Ignores a repeated event for the value already handled; the new value is stored before
        ' the dependent combo is refilled.
        If CStr(cmbDia.Tag) = CStr(cmbDia.SelectedValue) Then Exit Sub
        cmbDia.Tag = cmbDia.SelectedValue
        PreencheHoras()
    End Sub
    Private Sub cmbHora_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbHora.SelectedValueChanged
        If Inicio = True Or cmbHora.SelectedItem Is Nothing Then Exit Sub
        If CStr(cmbHora.Tag) = CStr(cmbHora.SelectedValue) Then Exit Sub
        cmbHora.Tag = cmbHora.SelectedValue
        PreencheDisciplinas()
    End Sub
End Class
