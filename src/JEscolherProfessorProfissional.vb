' A dialog for choosing one teacher of a class and a date range, which hands the choice back
' through a caller-supplied callback. The caller sets id_Turma, Data_Minima and Data_Maxima,
' assigns PodeImprimir and then calls PopulateForm. PopulateForm seeds both date pickers and fills
' the teacher combo from ProfessorService. The print click validates the selection and range,
' passes them to PodeImprimir and then closes the form.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL

Public Class JEscolherProfessorProfissional
    Inherits FormBase

    Dim ServicoProfessor As New ProfessorService
    Dim ServicoTurma As New TurmaService

    ''' <summary>
    ''' Receives the teacher id, the teacher's display text, the start date and the end date; when
    ''' it is Nothing, the form still closes after validation.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer, String, Date, Date)

#Region "Atributos"

    ''' <summary>
    ''' Lower bound of the allowed range, hidden from the designer's property grid; it must be set
    ''' before PopulateForm, which uses it to seed the pickers.
    ''' </summary>
    Private _Data_Minima As Date
    <System.ComponentModel.Browsable(False)>
    Public Property Data_Minima() As Date
        Get
            Return _Data_Minima
        End Get
        Set(value As Date)
            _Data_Minima = value
        End Set
    End Property

    Private _Data_Maxima As Date
    <System.ComponentModel.Browsable(False)>
    Public Property Data_Maxima() As Date
        Get
            Return _Data_Maxima
        End Get
        Set(value As Date)
            _Data_Maxima = value
        End Set
    End Property

    ''' <summary>
    ''' Class whose teachers fill the combo and against which the session user's roles are checked;
    ''' it must be set before PopulateForm.
    ''' </summary>
    Private _id_Turma As Integer
    Public Property id_Turma() As Integer
        Get
            Return _id_Turma
        End Get
        Set(value As Integer)
            _id_Turma = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Despite its name, this handles BtImprimir, and every failed check warns and returns without
    ''' closing.
    ''' </summary>
    Private Sub BtGravar_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click

        If cmbProfessor.SelectedItem Is Nothing Then
            MyMsg.W("Docente inválido.", "Validação de Informação")
            Exit Sub
        End If

        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A Data de Inicio não pode ser maior do que a Data de Fim.", "Validação de Informação")
            Exit Sub
        End If

        ' The lower checks compare full date-times, but the upper checks compare only dates; with
        ' Data_Minima at 10:00, a start at 09:00 that day fails, while any time on Data_Maxima's
        ' day passes.
        If DTPDataInicio.Value < Data_Minima Then
            MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.",
                    "Validação de Informação")
            Exit Sub
        End If
        If DTPDataInicio.Value.Date > Data_Maxima.Date Then
            MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.",
                    "Validação de Informação")
            Exit Sub
        End If

        If DTPDataFim.Value < Data_Minima Then
            MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.",
                    "Validação de Informação")
            Exit Sub
        End If
        If DTPDataFim.Value.Date > Data_Maxima.Date Then
            MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.",
                    "Validação de Informação")
            Exit Sub
        End If

        If Not PodeImprimir Is Nothing Then
            PodeImprimir.Invoke(CInt(cmbProfessor.SelectedValue), cmbProfessor.GetItemText(cmbProfessor.SelectedItem),
                                DTPDataInicio.Value, DTPDataFim.Value)
        End If
        Me.Dispose()
        Me.Close()

    End Sub

    Private Sub BtFechar_Click(sender As System.Object, e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub PreencheComboProfessores()

        ' The binding is dropped first so the item list can be cleared and refilled.
        cmbProfessor.DataSource = Nothing
        cmbProfessor.Items.Clear()
        Dim dt As DataTable = ServicoProfessor.DaListaProfessoresTurma(id_Turma).Sort("Professor", True).ToTable()

        ' A teacher who is neither the programme's course director for this class nor teaches in
        ' it sees only their own row.
        If SessionHelper.GetFromSession().User.E_Professor AndAlso
           Not SessionHelper.GetFromSession().User_profissional.TipoUtilizadorProgramaDirectorCurso(id_Turma, SessionHelper.GetFromSession().User.IDProfessor) And
           Not SessionHelper.GetFromSession().User_profissional.ProfessorEm_Turma(id_Turma, SessionHelper.GetFromSession().User.IDProfessor) Then

            ' Rows are gathered first and removed afterwards, since removing them inside the For
            ' Each over dt.Rows would break the enumeration.
            Dim lista As New List(Of DataRow)()

            For Each _row As DataRow In dt.Rows
                If CInt(_row("IDProfessor")) <> SessionHelper.GetFromSession().User.IDProfessor Then
                    lista.Add(_row)
                End If
            Next

            For i As Integer = 0 To lista.Count - 1
                dt.Rows.Remove(lista(i))
            Next
            dt.AcceptChanges()
        End If
        Call Gui.FillCombo(cmbProfessor, dt, "Professor", "IDProfessor")
        ' A single teacher is preselected; with none or several, nothing is selected, so printing
        ' requires an explicit choice.
        If cmbProfessor.Items.Count = 1 Then
            cmbProfessor.SelectedIndex = 0
        Else
            cmbProfessor.SelectedItem = Nothing
        End If
    End Sub

    Public Sub PopulateForm()

        Me.Cursor = Cursors.WaitCursor
        ' Only when now lies strictly inside the range do both pickers start at now; otherwise,
        ' for example with a range wholly in the past, both start at Data_Minima.
        If Date.Now > Me.Data_Minima And Date.Now < Me.Data_Maxima Then
            Me.DTPDataInicio.Value = Date.Now
            Me.DTPDataFim.Value = Date.Now
        Else
            Me.DTPDataInicio.Value = Me.Data_Minima
            Me.DTPDataFim.Value = Me.Data_Minima
        End If
        Call PreencheComboProfessores()
        Me.Cursor = Cursors.Default
    End Sub
End Class
