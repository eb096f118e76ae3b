' Lets the user choose a module and a mark date for an assessment sheet, then passes the choices
' and the loaded assessment table to the PodeImprimir callback. PopulateForm must run first. It
' copies its parameters and the school, session and configuration values into fields, fills the
' discipline or module combo, and sets which controls are visible, all while Inicio is raised so
' the change handlers stay idle. Picking a module, or toggling some checkboxes, starts
' AbreProgressBar in the background; it reloads _DTAvaliacao and records any error, and
' PreencheComboDatas then rebuilds the date list from that table. The print button can filter the
' table by shift, closes the form and calls the callback.
Imports EnsinoBasico.Vars
Imports System.Collections.Generic
Imports InovarServices.DTOPautaConfiguracao
Imports InovarServices.GLOBAL_.DALDTOsProfissional
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarProfissionalDAL.DAL

Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.GLOBAL_.LangsAndTraductions
Imports System.Linq
Imports InovarProfissionalDAL.DALDTOs
Imports Gizmox.WebGUI.Common.Resources
Imports System.Web
Imports System.Web.Security
Imports InovarServices.Profissional
Imports Gizmox.WebGUI.Common.Interfaces
Imports InovarMais.Core
Imports InovarServices.GLOBAL_.Interfaces


Public Class JEscolherModuloData
    Inherits InovarMais.Core.Web.FormBase

    Dim ServicoMatricula As New MatriculaService
    Dim ServicoImpressoes As New ImpressoesService
    Dim sCurso As New CursoService
    Dim ServicoProfessor As New ProfessorService

    ''' <summary>
    ''' Assessment rows for the current module. The background load writes it; the date combo fill,
    ''' the shift filter and the callback all read it.
    ''' </summary>
    Dim _DTAvaliacao As New System.Data.DataTable

    ''' <summary>
    ''' True only while PopulateForm runs. Filling combos and setting checkboxes raises change
    ''' events, and this flag stops those handlers from starting loads or refilling combos.
    ''' </summary>
    Dim Inicio As Boolean

    ''' <summary>
    ''' Holds the exception text from the background load. It is cleared at the start of each load,
    ''' and PreencheComboDatas shows it instead of filling the dates.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""

    Private _idProfessor As Integer
    Private _idDisciplina As Integer
    Private _idTurma As Integer
    Private _idComponenteFormacao As Integer
    Private _idOfertaTurno As Integer
    Private _mapa075 As Boolean
    Private _mapa002 As Boolean
    Private _mapa049 As Boolean
    Private _fromAreaDocenteClassificacoes As Boolean

    ''' <summary>
    ''' Receives module id, module label, print date, date label, the table, signature, hours,
    ''' _RemoverNotasZero, print-date, Excel, Word and notes flags, and the discipline id, in that
    ''' order. Nothing is called when it is Nothing.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer, String, Date, String, System.Data.DataTable, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Integer)

    Private _IDDaEscola As Integer = 0
    Private _AnoLectivoInicio1Periodo As Date = Nothing
    Private _AnoLectivoFim3Periodo As Date = Nothing
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _ConfigOrdemNAturalModulos As Boolean = False
    ''' <summary>
    ''' Module key taken from the session report settings. When the form is opened from the
    ''' classifications area (and not for mapa075), the module combo lists only this module.
    ''' </summary>
    Private _Reporting_FK_Modulo_Aval_Classificacoes As Integer = 0
    Private _IDModulo As Integer = 0
    Private _CalculaHoras As Boolean = False
    ''' <summary>
    ''' Starts True. It is cleared by the EvlaLor/mapa049 case or by the notes option, and the
    ''' zero-mark checkbox sets it to the inverse of its state.
    ''' </summary>
    Private _RemoverNotasZero As Boolean = True
    Private _CodigoEscolaMISI As String = ""
    Private _MostraExcel As Boolean
    Private _MostraWord As Boolean
    Private _MostraMapa049 As Boolean
    Private _SumariosPorInicioFim As Boolean = False
    Private _MostraColocarDataImpressao As Boolean
    Private _MostraNotasObs As Boolean = False
    Private _VerificaNotasHistorico As Boolean = False
    Private _EscondeAvalReprovado As Boolean = False

    ''' <summary>
    ''' Background work for StartAsyncTask. The exception is captured as text rather than thrown, so
    ''' the completion step PreencheComboDatas can report it. SetAsyncTaskAsFinished sits in Finally
    ''' so it runs whether or not the load threw.
    ''' </summary>
    Private Sub AbreProgressBar()
        _ErroBarraProgresso = ""

        Try
            CarregaPautaAvalModulos()
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Derives control visibility from the map flags in three cases: mapa002, mapa075, and the
    ''' generic case where neither is set. PopulateForm calls it, and so does every discipline
    ''' change.
    ''' </summary>
    Private Sub MostraEscondeCampos()

        ' Nothing resets this flag afterwards, so once the generic case sets it, hours stay
        ' calculated for every later load.
        If Not _mapa002 And Not _mapa075 Then _CalculaHoras = True

        ' The date panel is hidden for mapa075 because BtGravar_Click then prints with today's
        ' date instead of a chosen one.
        pnlData.Visible = Not _mapa075

        ' Cleared on every call, so a shift filter ticked for an earlier discipline is not
        ' silently carried over.
        chkAlunosTurno.Checked = False

        ' Example: _mapa049 False, _MostraColocarDataImpressao True, neither mapa002 nor mapa075
        ' set, so the hours option is shown.
        chkHoras.Visible = _mapa049 OrElse (_MostraColocarDataImpressao AndAlso Not _mapa002 And Not _mapa075)
        chkMostraDataImpressao.Visible = _MostraColocarDataImpressao AndAlso (_mapa002 OrElse _MostraMapa049)
        chkSemEquivalencias.Visible = _mapa002
        chkExcel.Visible = _MostraExcel
        chkWord.Visible = _MostraWord

        chkHoras3AnosCurso.Visible = _MostraMapa049

        If _mapa002 Then
            ' CURSO
            If _idOfertaTurno = 0 Then
                chkAlunosTurno.Visible = False
            Else
                chkAlunosTurno.Visible = sCurso.VerificaDisciplinaTemTurno(_idOfertaTurno)
            End If

            chkAssinatura.Visible = True
            chkFaltasRecuperada.Visible = False
            chkAlunoNotaZero.Visible = True
        Else
            'Movimentos Parciais e Mapas 049 e 120
            chkAlunosTurno.Visible = False

            ' For mapa075 the shift filter stays hidden; otherwise it follows the same shift rule
            ' as mapa002.
            If Not _mapa075 Then
                'Caso genérico
                If _idOfertaTurno = 0 Then
                    chkAlunosTurno.Visible = False
                Else
                    chkAlunosTurno.Visible = sCurso.VerificaDisciplinaTemTurno(_idOfertaTurno)
                End If

            End If

            ' Signature and zero-mark options belong only to mapa002; the recovered-absences
            ' option only to the other cases.
            chkAssinatura.Visible = False
            chkFaltasRecuperada.Visible = True
            chkAlunoNotaZero.Visible = False

        End If

        chkNotasObs.Visible = _mapa049

        ' Preticked only for mapa049 with EvlaLor.
        chkNotasObs.Checked = _mapa049 AndAlso SingularCases.EvlaLor()

    End Sub


    ''' <summary>
    ''' Calls the print service with the stored fields and the current checkbox states and replaces
    ''' _DTAvaliacao with the result. It then may tag rows with the date of their newest history
    ''' entry. It runs in the background from AbreProgressBar.
    ''' </summary>
    Private Sub CarregaPautaAvalModulos()
        ' The recovered-absences choice only applies in the generic case. For mapa002 and mapa075
        ' it is passed as False even if the box was ticked earlier.
        Dim chkFaltasRecuperada_Checked As Boolean = False

        If Not _mapa002 And Not _mapa075 Then
            chkFaltasRecuperada_Checked = chkFaltasRecuperada.Checked
        End If

        ' The notes option forces zero marks to be kept. The field stays False for later loads and
        ' is also passed to the callback.
        If _mapa049 AndAlso chkNotasObs.Checked Then
            _RemoverNotasZero = False
        End If

        ' The new table replaces the old one, so rows removed by an earlier shift filter come
        ' back.
        _DTAvaliacao = ServicoImpressoes.ImprimirPautaAvaliacaoModulos(_idTurma, _idDisciplina, _IDModulo, _IDDaEscola, _AnoLectivoInicio1Periodo, _AnoLectivoFim3Periodo, _NumPautaTurmaProcesso, _OrdemPautaAlfabetica, _idComponenteFormacao, _CalculaHoras,
                                                                       chkFaltasRecuperada_Checked, _RemoverNotasZero, chkSemEquivalencias.Checked, chkHoras3AnosCurso.Checked, _CodigoEscolaMISI,
                                                                       _SumariosPorInicioFim, _EscondeAvalReprovado)

        ' History dates are only looked up when there are marks and EvlaLor is set with mapa049.
        If _DTAvaliacao.Rows.Count > 0 AndAlso _VerificaNotasHistorico Then

            Dim servUtils As New UtilsAvaliacoesService

            ' All ids are collected so every history entry can be fetched in one call. The result
            ' is used as a map keyed by that id.
            Dim ids As System.Collections.Generic.List(Of Integer) = DataTables.ColumnAsList(_DTAvaliacao, "IdLinhaMatriculaModulo")

            Dim ModulosHistorico = servUtils.GetLinhaMatriculaModuloHistorico(ids, False, False)

            If ModulosHistorico IsNot Nothing AndAlso ModulosHistorico.Any() Then

                Dim uniqueHistoricDataNota As New System.Collections.Generic.List(Of String)

                For Each dr As System.Data.DataRow In _DTAvaliacao.Rows

                    ' Rows without the id fall back to 0 and are matched only if the history map
                    ' has a 0 key.
                    Dim linhaMatricModuloID As Integer = DataRows.Try(dr, "IdLinhaMatriculaModulo", 0)

                    If ModulosHistorico.ContainsKey(linhaMatricModuloID) Then

                        Dim historico = ModulosHistorico(linhaMatricModuloID)

                        'Ordenar descendente, porque quero o historico mais recente
                        Dim listaHistorico As System.Collections.Generic.List(Of DTOLinhaMatricModHistorico) = historico.OrderByDescending(Function(r) r._DataNota).ThenByDescending(Function(r) r._DataCriacaoRegisto).ToList

                        ' A row whose id maps to an empty history gets no date.
                        If Not listaHistorico.Any() Then
                            Continue For
                        End If

                        ' Newest by mark date, with ties broken by creation date.
                        Dim hist As DTOLinhaMatricModHistorico = listaHistorico.First

                        ' Only the newest entry is checked. If it has no observation text, the row
                        ' gets no history date even when older entries have text.
                        If Len(Trim(hist.NotaObs)) = 0 Then Continue For

                        Dim dataNota As String = hist._DataNota.To_ddmmyyyy_ZeroPadded

                        If String.IsNullOrWhiteSpace(dataNota) Then
                            Continue For
                        End If

                        ' Each date is written only to the first row that carries it. Example:
                        ' rows whose newest histories are 05/03, 05/03 and 12/04 give
                        ' DataNotaHistorico to the first and third rows only, so the combo lists
                        ' each history date once.
                        If Not uniqueHistoricDataNota.Contains(dataNota) Then
                            uniqueHistoricDataNota.Add(dataNota)

                            dr("DataNotaHistorico") = dataNota
                            ' Accepting changes keeps the edited value from showing as a pending
                            ' row change.
                            dr.AcceptChanges()

                        End If

                    End If

                Next

                _DTAvaliacao.AcceptChanges()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Completion step of the background load. It shows the captured error if there is one.
    ''' Otherwise it builds a two-column list where DataID holds the bare date and Data holds the
    ''' label, then binds it to cmbDatas.
    ''' </summary>
    Private Sub PreencheComboDatas()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            Dim DT As New System.Data.DataTable


            DT.Columns.Add("DataID", GetType(String))
            DT.Columns.Add("Data", GetType(String))

            DT.AcceptChanges()

            Dim DataNotaAnterior As String = ""

            Dim DV As New System.Data.DataView

            ' This is the table's own DefaultView, so the sort also applies to anything else that
            ' reads DefaultView.
            DV = _DTAvaliacao.DefaultView
            DV.Sort = "DataNota"

            For Each linha As System.Data.DataRowView In DV
                ' Comparing only with the previous value removes duplicates because the view is
                ' sorted by DataNota.
                If Not DataNotaAnterior = CStr(linha("DataNota")) Then
                    DT.Rows.Add(linha("DataNota"), linha("DataNota"))
                    DT.AcceptChanges()

                    DataNotaAnterior = linha("DataNota")
                End If
            Next

            ' History dates are already unique per table. Because DataNotaAnterior carries over
            ' from the first pass, a history date equal to the last plain date is also skipped.
            If _mapa049 AndAlso _VerificaNotasHistorico Then
                For Each linha As System.Data.DataRowView In DV
                    Dim DataNotaHistorico As String = linha.Try("DataNotaHistorico", "")
                    If Not DataNotaHistorico = "" Then

                        If Not DataNotaAnterior = DataNotaHistorico Then
                            ' Only the label gets the suffix; DataID keeps the bare date so
                            ' BtGravar_Click can convert it with CDateMinha.
                            DT.Rows.Add(DataNotaHistorico, DataNotaHistorico & " (histórico)")
                            DT.AcceptChanges()

                            DataNotaAnterior = DataNotaHistorico
                        End If
                    End If
                Next
            End If

            FillCombo(cmbDatas, DT, "Data", "DataID")
            ' Cleared so the user must choose a date, unless the list has exactly one entry.
            cmbDatas.SelectedItem = Nothing

            'Se há apenas uma data "escolhe-a" por defeito
            If cmbDatas.Items.Count = 1 Then cmbDatas.SelectedIndex = 0

        End If
    End Sub

    ''' <summary>
    ''' Builds the module list for the class and discipline, limited to the session's module when
    ''' opened from the classifications area. Outside mapa075, the module code may be replaced by
    ''' CheckCodigoModuloUFCD when the natural-order setting is off.
    ''' </summary>
    Private Sub PreencheComboModulo()

        Dim DT As New System.Data.DataTable

        DT.Columns.Add("IDModulo", GetType(Integer))
        DT.Columns.Add("Modulo", GetType(String))

        'O código e a designação do módulo são os correspondentes ao ms
        'pois necessito do pk destes módulos para depois saber quais desses módulos aparecem na Pauta_Avaliação com notas
        'se eu uma disciplina tiver módulos do ms3 com o mesmo código e designação de um módulo do ms7 e
        'algum aluno tiver nota no módulo do ms3 NÃO CONSIGO SABER SE TEM OU NÃO NOTA NO MÓDULO DO ms7
        Dim DTModulos As System.Data.DataTable = ServicoMatricula.DaModulosTurmaDisciplina(_idTurma, _idDisciplina, _ConfigOrdemNAturalModulos, _IDDaEscola)

        ' Holds either a DataRow array from Select or the whole DataRowCollection; both loops
        ' below work with either.
        Dim hhh

        ' Example: if the session module key is 42, only the row with Pk_ModuloCurricular 42 is
        ' listed.
        If Not _mapa075 AndAlso _fromAreaDocenteClassificacoes Then
            hhh = DTModulos.Select($"Pk_ModuloCurricular = {_Reporting_FK_Modulo_Aval_Classificacoes}")
        Else
            hhh = DTModulos.Rows
        End If

        If _mapa075 Then
            For Each DR As System.Data.DataRow In hhh
                DT.Rows.Add(DR(ModuloCurricular.Columns.Pk_ModuloCurricular), DR(ModuloCurricular.Columns.Codigo) & " - " & DR(ModuloCurricular.Columns.Designacao))
            Next
        Else
            For Each DR As System.Data.DataRow In hhh
                Dim fkModuloCurricular As Integer = DR(ModuloCurricular.Columns.Pk_ModuloCurricular)
                Dim CodigoModulo As String = DR(ModuloCurricular.Columns.Codigo)

                If Not _ConfigOrdemNAturalModulos Then
                    ' A new service instance is created for each row.
                    Dim _moduloService As New ModuloService
                    CodigoModulo = _moduloService.CheckCodigoModuloUFCD(fkModuloCurricular, DR(ModuloCurricular.Columns.Codigo))
                End If

                DT.Rows.Add(fkModuloCurricular, CodigoModulo & " - " & CStr(DR(ModuloCurricular.Columns.Designacao)))
            Next
        End If

        ' This sentinel makes the first selected value differ from Tag, so
        ' cmbModulos_SelectedValueChanged loads even if the same id was chosen before the refill.
        cmbModulos.Tag = -1000
        FillCombo(cmbModulos, DT, "Modulo", "IDModulo")

        ' Outside the classifications area the first module is preselected, which starts a load
        ' when Inicio is False. Otherwise nothing is selected, and the Load handler picks the
        ' module only if it is the only one.
        If Not _fromAreaDocenteClassificacoes AndAlso DT.Rows.Count > 0 Then
            cmbModulos.SelectedValue = DT.Rows(0).Try("IDModulo", 0)
        Else
            cmbModulos.SelectedIndex = -1
        End If

    End Sub

    ''' <summary>
    ''' Lists the class's disciplines, including those from earlier years. Each row holds discipline
    ''' id, full name and component id; the combo binds by Key and Value, and IdComp is read back on
    ''' selection.
    ''' </summary>
    Private Sub PreencheComboDisciplinas()
        Dim DT As New System.Data.DataTable

        DT.SetStructure
        DT.Columns.Add("IdComp", GetType(Integer))

        ' Configuration value for the current school year, passed to the service as a Double.
        Dim qAcumuladasEmAulas As Integer = ApplicationHelper.GetFromApplication().Config_profissional.GetValorFormulaParaMinutosTempoLectivo(SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)

        Dim disciplinas As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma) = New InovarProfissionalDAL.DAL.TurmaService().DaListaDisciplinasTurmaComAnosAnteriores(_idTurma, CDbl(qAcumuladasEmAulas))

        For Each dr As InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma In disciplinas
            DT.Rows.Add(dr.Pk_Disciplina, dr.NomeExtenso, dr.ID_ComponenteFormacao)
        Next

        DT.AcceptChanges()

        cmbDisciplinas.SetDataSource(DT, "Key", "Value")
        ' Left unselected; modules are filled only after the user picks a discipline.
        cmbDisciplinas.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Must be called before the form is used. It stores the parameters and settings, applies the
    ''' EvlaLor case, fills the discipline or module combo, sets the NIF-based flag, and then sets
    ''' visibility, all with Inicio raised.
    ''' </summary>
    Public Sub PopulateForm(ByVal MostraExcel As Boolean, ByVal MostraWord As Boolean, ByVal Mapa049 As Boolean, ByVal mostraColocarDataImpressao As Boolean, ByVal idProfessor As Integer, ByVal idDisciplina As Integer, ByVal idTurma As Integer, ByVal idComponenteFormacao As Integer, ByVal idOfertaTurno As Integer,
                            ByVal mapa075 As Boolean, ByVal mapa002 As Boolean, ByVal fromAreaDocenteClassificacoes As Boolean)

        Me.Cursor = Cursors.WaitCursor

        Inicio = True

        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim Session As SessionHelper = SessionHelper.GetFromSession


        _idProfessor = idProfessor
        _idDisciplina = idDisciplina
        _idTurma = idTurma
        _idComponenteFormacao = idComponenteFormacao
        _idOfertaTurno = idOfertaTurno
        _mapa075 = mapa075
        _mapa002 = mapa002
        _mapa049 = Mapa049
        _fromAreaDocenteClassificacoes = fromAreaDocenteClassificacoes

        _IDDaEscola = App.Escola.ID
        _AnoLectivoInicio1Periodo = Session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        _AnoLectivoFim3Periodo = Session.AnoLectivoProfissional.AnoLectivoFim3Periodo
        _NumPautaTurmaProcesso = App.Config_profissional.NumPautaTurmaProcesso
        _OrdemPautaAlfabetica = App.Config_profissional.OrdenarPautaAlfabeticamente
        _ConfigOrdemNAturalModulos = App.Config_profissional.ConfigOrdemNAturalModulos
        _Reporting_FK_Modulo_Aval_Classificacoes = Session.ReportProfissional.Reporting_FK_Modulo_Aval_Classificacoes
        _CodigoEscolaMISI = App.Escola_Profissional.CodigoMISI
        _MostraExcel = MostraExcel
        _MostraWord = MostraWord
        ' Mapa049 is stored in both _mapa049 and _MostraMapa049, so the two always hold the same
        ' value.
        _MostraMapa049 = Mapa049
        _SumariosPorInicioFim = App.Config_profissional.SumariosPorHoraInicioFim
        _MostraColocarDataImpressao = mostraColocarDataImpressao

        ' EvlaLor with mapa049 turns on history dates and keeps zero marks; the date combo is
        ' widened to fit the " (histórico)" labels.
        If SingularCases.EvlaLor() AndAlso _MostraMapa049 Then
            _VerificaNotasHistorico = True
            _RemoverNotasZero = False
            cmbDatas.Width = cmbModulos.Width
        End If

        If _fromAreaDocenteClassificacoes Then
            PreencheComboModulo()
            pnlDisciplina.Visible = False
        Else
            PreencheComboDisciplinas()
        End If

        ' Set only for this fixed NIF value; it is passed on to the assessment query.
        If "502424451" = App.Escola.NIF Then
            _EscondeAvalReprovado = True
        End If

        ' Runs last so visibility reflects the final field values.
        MostraEscondeCampos()

        Inicio = False

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Checks that a module is chosen and, except for mapa075, a date. It then filters by shift if
    ''' asked, works out the print date, closes the form and calls PodeImprimir.
    ''' </summary>
    Private Sub BtGravar_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click
        If cmbModulos.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o módulo.", "Impressões")
            Exit Sub
        End If

        If cmbDatas.SelectedItem Is Nothing And Not _mapa075 Then
            MyMsg.W("Não indicou a data.", "Impressões")
            Exit Sub
        End If

        ' Keeps only rows whose NumProcesso belongs to the teacher's students in this shift. Rows
        ' are collected first and removed afterwards, because removing while enumerating Rows
        ' would break the For Each.
        If chkAlunosTurno.Checked Then
            'Apenas alunos do turno

            Dim alunosTurno As New System.Collections.Generic.List(Of Integer)

            Dim DTAlunosProfessorDisciplina As List(Of DTOAlunosDaDisciplinaDoProfessor) = ServicoProfessor.DaListaAlunosProfessor(_idProfessor, _idTurma, _idDisciplina, _idOfertaTurno)

            For Each DR In DTAlunosProfessorDisciplina
                alunosTurno.Add(DR.Processo)
            Next

            Dim rowsRemove As New System.Collections.Generic.List(Of System.Data.DataRow)

            For Each dr As System.Data.DataRow In _DTAvaliacao.Rows
                'Remover os que não são do turno
                If Not alunosTurno.Contains(CInteger(dr("NumProcesso"))) Then
                    'os que não são do turno
                    rowsRemove.Add(dr)
                End If
            Next

            For i As Integer = 0 To rowsRemove.Count - 1
                _DTAvaliacao.Rows.Remove(rowsRemove.Item(i))
            Next

            _DTAvaliacao.AcceptChanges()
        End If

        ' Today's date is used for mapa075, where no date is chosen.
        Dim DataImpressao As Date = Date.Now.Date

        If Not _mapa075 Then
            ' Parsed from the bare date kept in DataID of the date combo.
            DataImpressao = CDateMinha(CStr(cmbDatas.SelectedValue))
        End If


        Me.Dispose()
        Me.Close()

        If PodeImprimir IsNot Nothing Then
            ' _RemoverNotasZero is passed instead of the checkbox state, so the EvlaLor and notes
            ' overrides reach the callback too.
            PodeImprimir(CInteger(cmbModulos.SelectedValue), cmbModulos.GetItemText(cmbModulos.SelectedItem), DataImpressao, cmbDatas.GetItemText(cmbDatas.SelectedItem),
                         _DTAvaliacao, chkAssinatura.Checked, chkHoras.Checked, _RemoverNotasZero, chkMostraDataImpressao.Checked, chkExcel.Checked, chkWord.Checked, chkNotasObs.Checked, _idDisciplina)
        End If

    End Sub

    Private Sub BtFechar_Click(sender As System.Object, e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tag holds the module currently loaded, so selecting the same module again does not start a
    ''' second load.
    ''' </summary>
    Private Sub cmbModulos_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles cmbModulos.SelectedValueChanged
        If Not Inicio Then
            If Not cmbModulos.SelectedItem Is Nothing Then
                Dim newIDModulo As Integer = CInteger(cmbModulos.SelectedValue)

                If CInteger(cmbModulos.Tag) <> newIDModulo Then
                    cmbModulos.Tag = cmbModulos.SelectedValue
                    _IDModulo = newIDModulo
                    StartAsyncTask(AddressOf AbreProgressBar, AddressOf PreencheComboDatas, 300, "", Nothing)
                Else
                    'Ja se esta a fazer load do relatório com esse modulo
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The recovered-absences choice is a query parameter, so the table is reloaded for the
    ''' selected module.
    ''' </summary>
    Private Sub chkFaltasRecuperada_CheckedChanged(sender As Object, e As EventArgs) Handles chkFaltasRecuperada.CheckedChanged
        If Not Inicio Then
            If Not cmbModulos.SelectedItem Is Nothing Then
                _IDModulo = CInteger(cmbModulos.SelectedValue)
                StartAsyncTask(AddressOf AbreProgressBar, AddressOf PreencheComboDatas, 300, "", Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads with the last _IDModulo without checking the module combo.
    ''' </summary>
    Private Sub chkAlunoNotaZero_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlunoNotaZero.CheckedChanged
        If Not Inicio Then
            _RemoverNotasZero = Not (chkAlunoNotaZero.Checked)
            StartAsyncTask(AddressOf AbreProgressBar, AddressOf PreencheComboDatas, 300, "", Nothing)
        End If
    End Sub

    Private Sub chkHoras3AnosCurso_CheckedChanged(sender As Object, e As EventArgs) Handles chkHoras3AnosCurso.CheckedChanged
        If Not Inicio Then
            If Not cmbModulos.SelectedItem Is Nothing Then
                _IDModulo = cmbModulos.SelectedValue
                StartAsyncTask(AddressOf AbreProgressBar, AddressOf PreencheComboDatas, 300, "", Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after PopulateForm has lowered Inicio, so auto-selecting a single module here starts
    ''' its load.
    ''' </summary>
    Private Sub JEscolherModuloData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If cmbModulos.Items.Count = 1 Then cmbModulos.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A new discipline refreshes its id and component, then the module list and the visibility.
    ''' The id becomes 0 when nothing is selected.
    ''' </summary>
    Private Sub cmbDisciplinas_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbDisciplinas.SelectedValueChanged
        If Not Inicio Then
            _idDisciplina = CInteger(cmbDisciplinas.SelectedValue, 0)
            _idComponenteFormacao = UiExtensions.GetSelectedItem(Of Integer)(cmbDisciplinas, "IdComp", 0)

            PreencheComboModulo()
            MostraEscondeCampos()
        End If
    End Sub

    ''' <summary>
    ''' Excel and Word are mutually exclusive: ticking one unticks the other.
    ''' </summary>
    Private Sub chkExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcel.CheckedChanged
        If chkExcel.Checked Then chkWord.Checked = False
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked Then chkExcel.Checked = False
    End Sub

End Class
