' A dialog that gathers print options for a recovery-period report and passes them to a
' caller-supplied callback. The caller sets the mostra* properties, then calls PopulateForm, which
' shows or hides the matching controls and, when classes are shown, fills the class combo from the
' students returned for the reporting disciplines and modules. When the print button is clicked,
' the handler checks the class choice, closes the form, and hands the class ID and checkbox states
' to PodeImprimir.
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms

Public Class JEscolherModulos_PorTurma
    Inherits FormBase

    Private ServicoEpRecup As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService
    ''' <summary>
    ''' The callback takes the class ID (0 when the class picker is hidden), then the checked states
    ''' of: all modules, only positives, all grades, book/page, professor, Word, Excel and print
    ''' date.
    ''' </summary>
    Public PodeImprimir As System.Action(Of Integer, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Private _mostraTurmas As Boolean
    Private _mostraOpcaoProfessor As Boolean
    Private _mostraOpcaoWord As Boolean
    Private _mostraOpcaoExcel As Boolean

    ''' <summary>
    ''' PopulateForm reads these mostra* flags only when it runs, so they must be set before calling
    ''' it.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property mostraTurmas As Boolean
        Get
            Return _mostraTurmas
        End Get
        Set(value As Boolean)
            _mostraTurmas = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property mostraOpcaoProfessor As Boolean
        Get
            Return _mostraOpcaoProfessor
        End Get
        Set(value As Boolean)
            _mostraOpcaoProfessor = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property mostraOpcaoWord As Boolean
        Get
            Return _mostraOpcaoWord
        End Get
        Set(value As Boolean)
            _mostraOpcaoWord = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property mostraOpcaoExcel As Boolean
        Get
            Return _mostraOpcaoExcel
        End Get
        Set(value As Boolean)
            _mostraOpcaoExcel = value
        End Set
    End Property

    ''' <summary>
    ''' This handler and the next keep the two checkboxes mutually exclusive when one is checked,
    ''' but both may be left unchecked.
    ''' </summary>
    Private Sub CkDisciplinaSeleccionada_CheckedChanged(sender As Object, e As EventArgs) Handles CkDisciplinaSeleccionada.CheckedChanged
        If CkDisciplinaSeleccionada.Checked = True Then
            CkTodasOsModulos.Checked = False
        End If
    End Sub

    Private Sub CkTodasOsModulos_CheckedChanged(sender As Object, e As EventArgs) Handles CkTodasOsModulos.CheckedChanged
        If CkTodasOsModulos.Checked = True Then
            CkDisciplinaSeleccionada.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Runs one student query for each reporting discipline and collects the distinct classes, so a
    ''' class with students in several disciplines appears once.
    ''' </summary>
    Private Sub PreencheTurmas()
        Dim UserSession As SessionHelper = SessionHelper.GetFromSession
        Dim UserApplication As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim dtTurmas As New DataTable

        Dim listaTurmas As New List(Of Integer)

        Dim EpRecup As InovarProfissionalDAL.DALDTOs.DTOEpocasRecuperacao = ServicoEpRecup.DaEpocaRecuperacaoActiva(UserApplication.Escola.ID, UserSession.AnoLectivoProfissional.AnoLectivoInteiro)

        dtTurmas.Columns.Add("IDTurma", GetType(Integer))
        dtTurmas.Columns.Add("Turma", GetType(String))
        dtTurmas.AcceptChanges()

        For Each IDDisciplina As Integer In UserSession.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao
            For Each aluno As InovarProfissionalDAL.DALDTOs.DTOAlunosProvaRecuperacao In ServicoEpRecup.DaListaAlunosClassificacaoProvaRecuperacao(EpRecup.PK_EpocaRecuperacao, New List(Of Integer) From {IDDisciplina}, UserSession.ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao, UserApplication.Config_profissional.AnoCurricular123)
                Dim idTurma As Integer = aluno.FK_Turma
                If Not listaTurmas.Contains(idTurma) Then
                    dtTurmas.Rows.Add(idTurma, aluno.Turma)
                    dtTurmas.AcceptChanges()
                End If
                ' Every class ID is added here, whether or not it was already in the list. Only
                ' the Contains check above prevents duplicate rows.
                listaTurmas.Add(idTurma)
            Next
        Next

        ' Sorting the default view and copying it with ToTable gives the combo its rows ordered by
        ' class name.
        Dim dv As DataView = dtTurmas.DefaultView
        dv.Sort = "Turma"

        Gui.FillCombo(cmbTurma, dv.ToTable, "Turma", "IDTurma")
        ' Clearing the selection makes the user pick a class on purpose, because the print handler
        ' rejects an empty choice.
        cmbTurma.SelectedItem = Nothing
    End Sub
    Public Overloads Sub PopulateForm(ByVal MostraDataImpressao As Boolean)
        Me.Cursor = Cursors.WaitCursor

        chkImprimeDataImpressao.Visible = MostraDataImpressao

        If mostraTurmas Then
            lbTurma.Visible = True
            cmbTurma.Visible = True
            PreencheTurmas()
        Else
            lbTurma.Visible = False
            cmbTurma.Visible = False
        End If
        chkProfessor.Visible = mostraOpcaoProfessor
        chkWord.Visible = mostraOpcaoWord
        chkExcel.Visible = mostraOpcaoExcel
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' Stays 0 when the class picker is hidden.
        Dim IDTurma As Integer = 0

        If mostraTurmas Then
            If cmbTurma.SelectedItem Is Nothing Then
                MyMsg.W("Não escolheu a turma.", "Impressões")
                ' When no class is chosen, the handler shows a warning and returns early, so the
                ' form stays open.
                CkDisciplinaSeleccionada.Checked = False
                Exit Sub
            Else
                IDTurma = CInt(cmbTurma.SelectedValue)
            End If
        End If

        Me.Dispose()
        Me.Close()

        ' The callback runs only if the caller assigned one. Otherwise the dialog simply closes.
        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(IDTurma, CkTodasOsModulos.Checked, CkSoPositivas.Checked, ckTodasNotas.Checked, chkMostraLivroFolha.Checked, chkProfessor.Checked, chkWord.Checked, chkExcel.Checked, chkImprimeDataImpressao.Checked)
        End If
    End Sub
End Class
