' Collects a teacher, a discipline with its shift offering, a month and a print type, then closes
' and passes these choices to the caller through the PodeImprimir delegate. The caller sets
' DT_Meses and then calls PopulateForm with the class ID. PopulateForm loads the teachers and
' selects one, which makes the selection handler load that teacher's disciplines. The month
' defaults to the current one. Printing starts from the print button, or as soon as one of the
' three print-type boxes becomes checked. The shared state is _IDTurma, the Inicio flag and
' cmbProfessor.Tag, which holds the teacher whose disciplines are loaded.
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Web
Public Class JEscolherDadosP066

    ''' <summary>
    ''' Receives, in order, the teacher ID, discipline ID, shift offering ID, month value, month
    ''' text and the states of the three print-type boxes.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer, Integer, Integer, Integer, String, Boolean, Boolean, Boolean)

    Dim sProf As New ProfessorService
    Dim sTurma As New TurmaService

    ''' <summary>
    ''' While True, the teacher selection handler returns at once, so filling the teacher combo in
    ''' PopulateForm does not load disciplines.
    ''' </summary>
    Dim Inicio As Boolean = True

#Region "Properties"
    ''' <summary>
    ''' Class ID stored by PopulateForm and used by both fill methods, so it must be set before
    ''' either runs.
    ''' </summary>
    Private _IDTurma As Integer = 0


    ''' <summary>
    ''' Bound with "Mes" as display text and "PK_Mes" as value, so the table needs both columns.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property DT_Meses As DataTable
#End Region

    ''' <summary>
    ''' Clears the old binding before rebinding, and sets Tag to -1000 so that the next teacher
    ''' selection always differs from Tag and reloads disciplines.
    ''' </summary>
    Private Sub PreencheProfessores()

        cmbProfessor.DataSource = Nothing
        cmbProfessor.Items.Clear()

        Dim DT As DataTable = sProf.DaListaProfessoresTurma(_IDTurma)
        Gui.FillCombo(cmbProfessor, DT, "Professor", "IDProfessor")
        cmbProfessor.Tag = -1000
        cmbProfessor.SelectedItem = Nothing

    End Sub

    ''' <summary>
    ''' Each combo value has the form "discipline#shift". A discipline found on more than one row
    ''' also gets a summary row with shift 0, which stands for all of its shifts. For example, rows
    ''' with values 7#3 and 7#5 gain a row 7#0.
    ''' </summary>
    Private Sub PreencheDisciplinas(IDProfessor As Integer)

        cmbDisciplina.DataSource = Nothing
        cmbDisciplina.Items.Clear()

        Dim DtsDisc As DataSet = sProf.DaListaDisciplinasProfessor(IDProfessor, _IDTurma, True)


        ' With one row or none, no discipline can repeat, so no summary rows are needed.
        If DtsDisc.Tables(0).Rows.Count > 1 Then

            Dim LastIDDisc As Integer
            Dim ListaRepetidos As New List(Of String)

            LastIDDisc = 0

            '--------------------------------------------------------------------------------------------
            '---------ADICIONA A LINHA DE DISCIPLINAS REPETIDAS ---------
            '--------------------------------------------------------------------------------------------
            '"PERCORRE TODAS DISCIPLINAS QUE TÊM MAIS DO QUE UM TURNO"
            For Each Rw As DataRow In DtsDisc.Tables(0).Rows
                ' A summary is added only when the ID differs from the previous row, so each
                ' discipline gets one summary only when its rows are adjacent.
                If LastIDDisc <> CInt(Rw("IDDisciplina")) Then
                    '"SE EXISTIR, POR A PRIMEIRA A REPETIRA E ADICIONA COMO MATERIA GERAL"
                    If DtsDisc.Tables(0).Select("IDDisciplina = " & CInt(Rw("IDDisciplina"))).Length > 1 Then
                        ListaRepetidos.Add(Rw("IDDisciplina") & "#" & "<Todos os Turnos (" & Rw("Abreviatura") & ")>")
                    End If
                End If
                LastIDDisc = Rw("IDDisciplina")
            Next
            '"ADICIONA AS DISCIPLINAS COLETIVAS À TABELA DE DISCIPLINAS QUE VÃO FICAR NO COMBO"
            For k As Integer = 0 To ListaRepetidos.Count - 1
                Dim ParteDisc() As String = Split(ListaRepetidos(k), "#")
                DtsDisc.Tables(0).Rows.Add(ParteDisc(0), ParteDisc(0) & "#0", ParteDisc(1), 0, 0, 0, 0)
                DtsDisc.AcceptChanges()
            Next

            '--------------------------------------------------------------------------------------------


            '--------------------------------------------------------------------------------------------
            '---------FIM ADICIONA A LINHA DE DISCIPLINAS REPETIDAS ---------
            '--------------------------------------------------------------------------------------------

        End If


        Gui.FillCombo(cmbDisciplina, DtsDisc.Tables(0), "Disciplina", "IDDisciplinaIDOfertaTurno")

        ' Selecting the first entry means a discipline is already chosen after any teacher change.
        If cmbDisciplina.Items.Count <> 0 Then cmbDisciplina.SelectedIndex = 0


    End Sub

    Public Sub PopulateForm(IDTurma As Integer, IDProfessor As Integer, MostraFaltas As Boolean, MostraValidarHoras As Boolean)

        Inicio = True

        _IDTurma = IDTurma

        '########################################################################
        'CARREGAMENTO DA LISTA DE PROFESSORES DA TURMA
        '########################################################################
        PreencheProfessores()

        Inicio = False

        '########################################################################
        'COLOCADO O PROFESSOR SE FOR DIRECTOR DE TURMA OU DIRECTOR DE CURSO
        '########################################################################
        If sTurma.VerificaDirectorTumaDaTurma(_IDTurma, IDProfessor) OrElse sTurma.VerificaDirectorCursoDaTurma(_IDTurma, IDProfessor) Then
            cmbProfessor.SelectedValue = IDProfessor
        Else
            cmbProfessor.SelectedValue = IDProfessor
            cmbProfessor.Enabled = False
        End If


        Gui.FillCombo(cmbNomeMes, DT_Meses, "Mes", "PK_Mes")
        cmbNomeMes.SelectedItem = Nothing
        ' Selects by value, so this works only if PK_Mes holds month numbers, where 1 means
        ' January.
        If cmbNomeMes.Items.Count > 0 Then cmbNomeMes.SelectedValue = Date.Now.Month


    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the inputs in a fixed order and stops at the first gap. A failed check unchecks all
    ''' three boxes so that checking one again retries the print.
    ''' </summary>
    Private Sub Imprime()

        Dim IDProfessor As Integer
        Dim IDMes As Integer
        Dim NomeMes As String
        Dim SemRegistos As Boolean
        Dim ComRegistos As Boolean
        Dim ComRegistosC As Boolean

        Dim IDDisciplina As Integer
        Dim IDOfertaTurno As Integer

        Dim TextoAeDisciplina() As String

        '#######################################################################################
        'SE TODOS OS CAMPOS ESTIVEREM PREENCHIDOS
        '#######################################################################################
        If cmbProfessor.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o(a) Professor(a).", "Validações")
            CkbSemRegistos.Checked = False
            chkComRegistosManual.Checked = False
            chkComRegistosCompleto.Checked = False
            cmbProfessor.Focus()
            Exit Sub
        End If

        If cmbDisciplina.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou a Disciplina.", "Validações")
            CkbSemRegistos.Checked = False
            chkComRegistosManual.Checked = False
            chkComRegistosCompleto.Checked = False
            cmbDisciplina.Focus()
            Exit Sub
        End If


        If cmbNomeMes.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o Mês.", "Validações")
            CkbSemRegistos.Checked = False
            chkComRegistosManual.Checked = False
            chkComRegistosCompleto.Checked = False
            cmbNomeMes.Focus()
            Exit Sub
        End If

        ' Nothing is checked in this case, so the boxes need no reset.
        If CkbSemRegistos.Checked = False And chkComRegistosManual.Checked = False And chkComRegistosCompleto.Checked = False Then
            MyMsg.W("Não indicou o Tipo de Impressão.", "Validações")
            Exit Sub
        End If


        IDProfessor = cmbProfessor.SelectedValue

        ' A value of "7#3" gives discipline 7 and shift 3, and a summary row's "7#0" gives shift
        ' 0.
        TextoAeDisciplina = Split(cmbDisciplina.SelectedValue, "#")
        IDDisciplina = TextoAeDisciplina(0)
        IDOfertaTurno = TextoAeDisciplina(1)

        IDMes = cmbNomeMes.SelectedValue
        NomeMes = cmbNomeMes.GetItemText(cmbNomeMes.SelectedItem)

        SemRegistos = CkbSemRegistos.Checked
        ComRegistos = chkComRegistosManual.Checked
        ComRegistosC = chkComRegistosCompleto.Checked

        ' Every value is copied into locals before the form is disposed, so the callback never
        ' reads the disposed controls.
        Me.Dispose()
        Me.Close()

        If Not PodeImprimir Is Nothing Then
            PodeImprimir(IDProfessor, IDDisciplina, IDOfertaTurno, IDMes, NomeMes, SemRegistos, ComRegistos, ComRegistosC)
        End If


    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Imprime()
    End Sub

    ''' <summary>
    ''' Unchecking a box during validation raises this event again with Checked False, so Imprime
    ''' does not run a second time.
    ''' </summary>
    Private Sub CkbSemRegistos_CheckedChanged(sender As Object, e As EventArgs) Handles CkbSemRegistos.CheckedChanged
        If CkbSemRegistos.Checked = True Then Imprime()
    End Sub

    Private Sub chkComRegistosManual_CheckedChanged(sender As Object, e As EventArgs) Handles chkComRegistosManual.CheckedChanged
        If chkComRegistosManual.Checked = True Then Imprime()
    End Sub

    Private Sub chkComRegistosCompleto_CheckedChanged(sender As Object, e As EventArgs) Handles chkComRegistosCompleto.CheckedChanged
        If chkComRegistosCompleto.Checked = True Then Imprime()
    End Sub

    Private Sub cmbProfessor_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbProfessor.SelectedValueChanged
        If Inicio = True Or cmbProfessor.SelectedItem Is Nothing = True Then Exit Sub
        ' Skips the reload when the selected teacher is the one whose disciplines are already
        ' loaded.
        If CInt(cmbProfessor.Tag) = CInt(cmbProfessor.SelectedValue) Then Exit Sub
        cmbProfessor.Tag = cmbProfessor.SelectedValue
        PreencheDisciplinas(cmbProfessor.SelectedValue)
    End Sub

    Private Sub JEscolherDadosP066_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
