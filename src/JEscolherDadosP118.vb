' A dialog that lets the user pick a module and a date and then passes that choice, with the
' loaded evaluation data, to the PodeImprimir callback. PopulateForm reads the school and session
' settings into private fields and fills the module combo. Choosing a module starts an
' asynchronous load through AbreProgressBar. PreencheComboDatas then builds the date list from
' that data. The Inicio flag and the module combo's Tag keep the load from firing while the form
' is being filled, or firing again for a module that is already loaded.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL.DAL
Imports System.Data
Imports Newtonsoft.Json
Imports InovarProfissionalDAL.Entity
Imports SubSonic
Imports Telerik.Reporting

Public Class JEscolherDadosP118


    Private sImpressoes As New ImpressoesServiceNew
    Private sMatricula As New MatriculaService


    ''' <summary>
    ''' Filled by the background load, read by PreencheComboDatas, and handed unchanged to
    ''' PodeImprimir.
    ''' </summary>
    Private _DTAvaliacao As New DataTable
    ''' <summary>
    ''' True only while PopulateForm runs, so selection events raised by filling the combo do not
    ''' start a load.
    ''' </summary>
    Private Inicio As Boolean

    ''' <summary>
    ''' Carries the exception text from the background load to its completion step. An empty value
    ''' means the load succeeded.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    <System.ComponentModel.Browsable(False)> Public Property idProfessor() As Integer
        Get
            Return _idProfessor
        End Get
        Set(ByVal value As Integer)
            _idProfessor = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property idDisciplina() As Integer
        Get
            Return _idDisciplina
        End Get
        Set(ByVal value As Integer)
            _idDisciplina = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property idTurma() As Integer
        Get
            Return _idTurma
        End Get
        Set(ByVal value As Integer)
            _idTurma = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property idComponenteFormacao() As Integer
        Get
            Return _idComponenteFormacao
        End Get
        Set(ByVal value As Integer)
            _idComponenteFormacao = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property idOfertaTurno() As Integer
        Get
            Return _idOfertaTurno
        End Get
        Set(ByVal value As Integer)
            _idOfertaTurno = value
        End Set
    End Property

    Private _idProfessor, _idDisciplina, _idTurma, _idComponenteFormacao, _idOfertaTurno As Integer


    ''' <summary>
    ''' Receives the selected date value, the contents text, the loaded table and the Word checkbox
    ''' state. If it is unset, printing only closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of String, String, DataTable, Boolean)

    ''' <summary>
    ''' Set by PopulateForm from the application and session helpers. These values are passed to the
    ''' P118 load and the module query.
    ''' </summary>
    Private _IDDaEscola As Integer = 0
    Private _AnoLectivoInicio1Periodo As Date = Nothing
    Private _AnoLectivoFim3Periodo As Date = Nothing
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _Reporting_FK_Modulo_Aval_Classificacoes As Integer = 0
    Private _IDModulo As Integer = 0
    Private _CodigoNomeModulo As String = ""


    ''' <summary>
    ''' Runs as the async task body. Any exception is stored rather than thrown, and the Finally
    ''' block marks the task finished, so PreencheComboDatas still runs on failure.
    ''' </summary>
    Private Sub AbreProgressBar()
        _ErroBarraProgresso = ""
        Try
            _DTAvaliacao = sImpressoes.Imprimir_P118(_idTurma, _idDisciplina,
                                                   _IDModulo, _CodigoNomeModulo,
                                                   _IDDaEscola, _AnoLectivoInicio1Periodo, _AnoLectivoFim3Periodo,
                                                   _NumPautaTurmaProcesso, _OrdemPautaAlfabetica,
                                                   _idComponenteFormacao)
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub


    Private Sub PreencheComboDatas()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            ' The module selection is cleared so printing waits for a module that loads, and
            ' selecting it again retries the load.
            cmbModulos.Tag = -1000
            cmbModulos.SelectedItem = Nothing
            Exit Sub
        End If

        Dim dt1 As New DataTable
        dt1.Columns.Add("DataID", GetType(String))
        dt1.Columns.Add("Data", GetType(String))
        dt1.AcceptChanges()

        Dim Ultimo As String = ""

        Dim dv As New DataView
        dv = _DTAvaliacao.DefaultView
        ' Sorting puts equal dates next to each other, so comparing each row with the previous one
        ' is enough to drop duplicates. For example, sorted values A, A, B add only A and B.
        dv.Sort = "DataNota"

        ' The "<Todas>" entry has an empty DataID, so choosing it passes an empty string as the
        ' date to PodeImprimir.
        dt1.Rows.Add("", "<Todas>")
        For Each lin As DataRowView In dv
            If Ultimo <> CStr(lin.Item("DataNota")) Then
                dt1.Rows.Add(lin.Item("DataNota"), lin.Item("DataNota"))
                dt1.AcceptChanges()
                Ultimo = CStr(lin.Item("DataNota"))
            End If
        Next

        Gui.FillCombo(cmbDatas, dt1, "Data", "DataID")
        ' Cleared so the user must pick a date explicitly before printing.
        cmbDatas.SelectedItem = Nothing
    End Sub

    Private Sub PreencheComboModulo()
        Dim dt1 = New DataTable
        dt1.Columns.Add("IDModulo", GetType(Integer))
        dt1.Columns.Add("Modulo", GetType(String))

        ' Only modules whose key equals the session's report module key are kept. If none match,
        ' the combo is empty and printing cannot pass the module check.
        Dim rows() = sMatricula.DaModulosTurmaDisciplina(_idTurma, _idDisciplina, _ConfigOrdemNAturalModulos, _IDDaEscola).Select("Pk_ModuloCurricular = " & _Reporting_FK_Modulo_Aval_Classificacoes & "")

        For i As Integer = 0 To rows.Length - 1
            Dim row As DataRow = rows(i)
            ' The display text is the module code and its designation joined by " » ".
            dt1.Rows.Add(row.Item(ModuloCurricular.Columns.Pk_ModuloCurricular), CStr(row.Item(ModuloCurricular.Columns.Codigo)) & " » " & CStr(row.Item(ModuloCurricular.Columns.Designacao)))
        Next

        ' Resetting Tag means the next selection differs from the last loaded key and triggers a
        ' load.
        cmbModulos.Tag = -1000
        Gui.FillCombo(cmbModulos, dt1, "Modulo", "IDModulo")
        cmbModulos.SelectedItem = Nothing
    End Sub

    Public Sub PopulateForm()
        Me.Cursor = Cursors.WaitCursor
        ' Set before filling, so the SelectedValueChanged events raised by FillCombo are ignored.
        Inicio = True

        Dim _AppHelper = ApplicationHelper.GetFromApplication()
        Dim _SessionHelper = SessionHelper.GetFromSession()


        _IDDaEscola = _AppHelper.Escola.ID

        _AnoLectivoInicio1Periodo = _SessionHelper.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        _AnoLectivoFim3Periodo = _SessionHelper.AnoLectivoProfissional.AnoLectivoFim3Periodo

        _NumPautaTurmaProcesso = _AppHelper.Config_profissional.NumPautaTurmaProcesso
        _OrdemPautaAlfabetica = _AppHelper.Config_profissional.OrdenarPautaAlfabeticamente

        _ConfigOrdemNAturalModulos = _AppHelper.Config_profissional.ConfigOrdemNAturalModulos
        _Reporting_FK_Modulo_Aval_Classificacoes = _SessionHelper.ReportProfissional.Reporting_FK_Modulo_Aval_Classificacoes

        ' Must run after the fields above are set, because the module query depends on them.
        PreencheComboModulo()
        Inicio = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        If cmbModulos.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o módulo.", "Impressões")
            Exit Sub
        End If

        If cmbDatas.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou a data.", "Impressões")
            Exit Sub
        End If

        Me.Dispose()
        Me.Close()

        ' This is the DataID of the chosen entry: a date string, or empty for "<Todas>".
        Dim DataImp As String = CStr(cmbDatas.SelectedValue)

        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(DataImp, txtConteudos.Text, _DTAvaliacao, chkWord.Checked)
        End If

    End Sub

    ''' <summary>
    ''' Closes the dialog without invoking PodeImprimir.
    ''' </summary>
    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub cmbModulos_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModulos.SelectedValueChanged
        ' Ignores changes during PopulateForm and changes that clear the selection.
        If Not (Inicio Or cmbModulos.SelectedItem Is Nothing) Then
            Dim IDAluno As Integer = Utils.CInteger(cmbModulos.SelectedValue)
            ' Compares against the last loaded key in Tag, so reselecting the same module does not
            ' reload its data.
            If Utils.CInteger(cmbModulos.Tag) <> IDAluno Then
                cmbModulos.Tag = cmbModulos.SelectedValue

                _IDModulo = IDAluno
                _CodigoNomeModulo = cmbModulos.GetItemText(cmbModulos.SelectedItem)

                ' AbreProgressBar loads the data, then PreencheComboDatas runs with the result or
                ' the stored error.
                Me.StartAsyncTask(
                    AddressOf AbreProgressBar,
                    AddressOf PreencheComboDatas, 300, "", Nothing)

            End If
        End If

    End Sub


End Class
