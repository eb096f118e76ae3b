' A dialog that asks for one choice in a single combo box and passes it to a callback. The
' EscolherDatasEpocaRecuperacao flag picks the mode: either dates from the recovery calendar of
' IDEpocaRecuperacao, or the roles the session's teacher holds for AnoLectivo and ID_Escola. The
' caller sets the properties and callbacks, then calls PopulateForm before the user clicks print.
' The same flag later decides the warning text and which callback gets the value.
Imports InovarDal
Imports InovarServices
Imports InovarServices.GLOBAL_.Profissional
Imports InovarProfissionalDAL
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Public Class JEscolherCargo
    Inherits FormBase

    'Properties
    Private ServicoProfessor As New DAL.ProfessorService
    Private ServicoEPRecup As New DAL.ProvasRecuperacaoService

    ''' <summary>
    ''' Read only in role mode, with the teacher from the session, to check which roles apply.
    ''' </summary>
    Private _AnoLectivo As Integer
    <System.ComponentModel.Browsable(False)> _
    Public Property AnoLectivo() As Integer
        Get
            Return _AnoLectivo
        End Get
        Set(value As Integer)
            _AnoLectivo = value
        End Set
    End Property

    Private _ID_Escola As Integer
    <System.ComponentModel.Browsable(False)> _
    Public Property ID_Escola() As Integer
        Get
            Return _ID_Escola
        End Get
        Set(value As Integer)
            _ID_Escola = value
        End Set
    End Property

    Private _EscolherDatasEpocaRecuperacao As Boolean
    <System.ComponentModel.Browsable(False)> _
    Public Property EscolherDatasEpocaRecuperacao As Boolean
        Get
            Return _EscolherDatasEpocaRecuperacao
        End Get
        Set(value As Boolean)
            _EscolherDatasEpocaRecuperacao = value
        End Set
    End Property

    ''' <summary>
    ''' Read only in date mode, to fetch the calendar dates.
    ''' </summary>
    Private _IDEpocaRecuperacao As Integer

    <System.ComponentModel.Browsable(False)> _
    Public Property IDEpocaRecuperacao As Integer
        Get
            Return _IDEpocaRecuperacao
        End Get
        Set(value As Integer)
            _IDEpocaRecuperacao = value
        End Set
    End Property

    ''' <summary>
    ''' Receives the chosen role ID, 1 or 2. Either callback may be left Nothing, and the click
    ''' handler then just closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer)
    Public PodeImprimirDataCalendarioEpocaRecuperacao As Action(Of String)

    Private Sub PreencheComboDatasEpocaRecup()

        Dim TabelaAuxCargos As New DataTable
        ' ID is String because each date text is both key and display, so the click handler
        ' converts SelectedValue with CStr.
        TabelaAuxCargos.Columns.Add("ID", GetType(String))
        TabelaAuxCargos.Columns.Add("Valor", GetType(String))
        TabelaAuxCargos.AcceptChanges()

        Dim Datas = ServicoEPRecup.DAListaDatasCalendarioProvaRecuperacao(IDEpocaRecuperacao)
        For i = 0 To Datas.Count - 1
            TabelaAuxCargos.Rows.Add(Datas(i), Datas(i))
        Next

        TabelaAuxCargos.AcceptChanges()


        ' Insere e mostra as datas possíveis...
        Call Gui.FillCombo(cmbCargo, TabelaAuxCargos, "Valor", "ID")
        ' Clearing the selection makes the user pick explicitly, since the click handler rejects
        ' Nothing.
        cmbCargo.SelectedItem = Nothing

    End Sub

    Private Sub PreencheComboCargos()
        Dim TabelaAuxCargos As New DataTable
        TabelaAuxCargos.Columns.Add("ID", GetType(Integer))
        TabelaAuxCargos.Columns.Add("Valor", GetType(String))
        TabelaAuxCargos.AcceptChanges()

        ' Each role check adds its own row, so a teacher with both roles sees two entries. A
        ' teacher with neither sees an empty combo, and every click then only warns.
        Dim dataDirectorTurma As Boolean = _
            SessionVariablesProfissional.VerificaProfessorDirectorTurma _
            (AnoLectivo, SessionHelper.GetFromSession.Report.FK_Professor, ID_Escola)

        If dataDirectorTurma Then
            TabelaAuxCargos.Rows.Add(1, "Director de Turma")
        End If

        Dim dataDirectorCurso As Boolean = _
            SessionVariablesProfissional.VerificaProfessorDiretorCurso _
            (AnoLectivo, SessionHelper.GetFromSession.Report.FK_Professor, ID_Escola)

        If dataDirectorCurso Then
            TabelaAuxCargos.Rows.Add(2, "Director de Curso")
        End If

        TabelaAuxCargos.AcceptChanges()


        Call Gui.FillCombo(cmbCargo, TabelaAuxCargos, "Valor", "ID")
        cmbCargo.SelectedItem = Nothing
    End Sub


    Public Sub PopulateForm()

        ' The label and the combo contents both follow the flag, which must be set before this
        ' call.
        If EscolherDatasEpocaRecuperacao Then
            lbCargo.Text = "Datas"
            PreencheComboDatasEpocaRecup()
        Else
            PreencheComboCargos()
            lbCargo.Text = "Cargo"
        End If

    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        ' With no selection the form stays open after a mode-specific warning.
        If cmbCargo.SelectedItem Is Nothing Then
            If EscolherDatasEpocaRecuperacao Then
                MyMsg.W("Não indicou a Data.", "Impressões")
            Else
                MyMsg.W("Não indicou o cargo.", "Impressões")
            End If

            Exit Sub
        Else
            ' The form is closed first and the chosen callback runs afterwards.
            Me.Dispose()
            Me.Close()


            If EscolherDatasEpocaRecuperacao Then
                If PodeImprimirDataCalendarioEpocaRecuperacao IsNot Nothing Then
                    PodeImprimirDataCalendarioEpocaRecuperacao(CStr(cmbCargo.SelectedValue))
                End If
            Else
                If PodeImprimir IsNot Nothing Then
                    ' CInt matches the Integer ID column filled in PreencheComboCargos.
                    PodeImprimir(CInt(cmbCargo.SelectedValue))
                End If
            End If


        End If

    End Sub


    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

End Class
