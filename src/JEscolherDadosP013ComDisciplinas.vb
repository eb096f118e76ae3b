' Lets the user choose the print type, date limits, layout options and subjects for a P013 print,
' but does not print anything itself. The caller assigns lDiscHabilitacoes and PodeImprimir, then
' calls PopulateForm, which sets the defaults and fills the subject grid from table 0 of that
' DataSet. The CheckedChanged handlers make each group of options behave like radio buttons. The
' print button checks the choices, copies the DataSet without the unticked subjects, closes the
' form and passes everything to PodeImprimir as a DadosP013ComDisciplina.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL

Public Partial Class JEscolherDadosP013ComDisciplinas
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Table 0 must have a NomeExtenso column and must be assigned before PopulateForm runs,
    ''' because PreencheListaDisciplinas reads it directly.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property lDiscHabilitacoes As DataSet
    ''' <summary>
    ''' Points to the same DataSet as lDiscHabilitacoes, not a copy.
    ''' </summary>
    Dim _lDiscHabilitacoesInicial As New DataSet
    ''' <summary>
    ''' Stays 0 until PopulateForm stores the class id, which chkTodosAlunos_CheckedChanged then
    ''' uses to reload the subjects.
    ''' </summary>
    Dim _FkTurma As Integer = 0
    ''' <summary>
    ''' Closes the form without invoking PodeImprimir, so the caller receives no print data.
    ''' </summary>
    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Every subject starts ticked. Each grid row's Tag holds its source DataRow, which
    ''' BtGravar_Click uses to map unticked grid rows back to table rows. A DBNull NomeExtenso makes
    ''' CStr throw.
    ''' </summary>
    Private Sub PreencheListaDisciplinas()
        Me.Cursor = Cursors.WaitCursor
        DGDisciplinas.Clear()
        For Each dr As DataRow In lDiscHabilitacoes.Tables(0).Rows
            DGDisciplinas.Rows.Add(True, CStr(dr.Item("NomeExtenso")))
            DGDisciplinas.LastRow.Tag = dr
        Next
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        Dim Tipo As Integer = 0
        Dim bImprimeOBS As Boolean
        Select Case True
            ' Select Case True takes the first checked box in this order, so if two were somehow
            ' checked, the lower Tipo wins.
            Case Is = CkbApenasDisciplinas.Checked : Tipo = 1
            Case Is = CkbDisciplinasModulos.Checked : Tipo = 2
            Case Is = CkbRegistoCompleto.Checked : Tipo = 3
        End Select
        If Tipo = 0 Then
            MyMsg.W("Não indicou o tipo de impressão.", "Impressões")
            Exit Sub
        End If
        If Tipo = 3 Then
            ' Only the complete record (Tipo 3) needs a limit. Types 1 and 2 skip all the date
            ' checks.
            If (Not Me.CkbAnoLectivoCorrente.Checked And Not Me.CkbTodosAnosLectivos.Checked And (Not Me.chkEntreDatas.Checked)) Then
                MyMsg.W("Não indicou o limite da impressão.", "Impressões")
                Exit Sub
            End If
            If chkEntreDatas.Checked Then
                ' Equal start and end dates are accepted. Only a start date after the end date is
                ' rejected.
                If DTPDataInicio.Value > DTPDataFim.Value Then
                    MyMsg.W("O intervalo de datas não é válido.", "Impressões")
                    Exit Sub
                End If
            End If
        End If
        Me.DGDisciplinas.Update()
        ' Unticked subjects are removed from a copy, so lDiscHabilitacoes keeps every row.
        Dim dsImprimir As DataSet = Me.lDiscHabilitacoes.Copy()
        Dim remover As New List(Of DataRow)
        For Each r As DataGridViewRow In DGDisciplinas.Rows
            If Not CType(r.Cells(dgtUsar.Name).Value, Boolean) Then
                ' Finds the tagged row's index in the source table and takes the row at that index
                ' in the copy. For example, an unticked row tagged with source row 3 removes row 3
                ' of the copy. This relies on Copy keeping the row order.
                remover.Add(dsImprimir.Tables(0).Rows(Me.lDiscHabilitacoes.Tables(0).Rows.IndexOf(CType(r.Tag, DataRow))))
            End If
        Next
        ' Removal happens after the grid loop so that deleting rows cannot shift the indexes that
        ' are still being looked up.
        For Each dr As DataRow In remover
            dsImprimir.Tables(0).Rows.Remove(dr)
        Next
        ' Marks the remaining rows as Unchanged, so the receiver sees the copy without pending row
        ' states.
        dsImprimir.AcceptChanges()
        If dsImprimir.Tables(0).Rows.Count = 0 Then
            MyMsg.W("Não indicou nenhuma disciplina.", "Impressões")
            Exit Sub
        End If

        ' Observations are printed if either observation box is ticked. The enrolment-observation
        ' flag is also passed on separately.
        bImprimeOBS = chkObservacoes.Checked
        If chkObsMatricula.Checked = True Then
            bImprimeOBS = True
        End If
        Me.Dispose()
        Me.Close()
        ' The arguments are positional and almost all Boolean, so their order must match the
        ' constructor's parameter list exactly; a swapped pair still compiles.
        Dim _Dados As New DadosP013ComDisciplina(Tipo,
                                                 CkbAnoLectivoCorrente.Checked,
                                                 chkEntreDatas.Checked,
                                                 Me.DTPDataInicio.Value,
                                                 Me.DTPDataFim.Value,
                                                 dsImprimir,
                                                 Me.chkAssinaturaDC.Checked,
                                                 Me.chkWord.Checked,
                                                 Me.chkImprimirPaginacao.Checked,
                                                 chkSemRubrica.Checked,
                                                 Me.chkMediaCursoDecLei139.Checked,
                                                 Me.chkTodosAlunos.Checked,
                                                 Me.chkFCT.Checked,
                                                 Me.chkPAP.Checked,
                                                 bImprimeOBS,
                                                 Me.chkLinhasAlternadas.Checked,
                                                 Me.chkObsMatricula.Checked,
                                                 Me.chkAssinaDT.Checked,
                                                 Me.chkMediaEmPontos.Checked,
                                                 Me.chkAssinaturaServicosAdministracaoEscolar.Checked)
        ' With no callback assigned, the form simply closes and the choices are discarded.
        If Not PodeImprimir Is Nothing Then
            PodeImprimir.Invoke(_Dados)
        End If
    End Sub
    ''' <summary>
    ''' The three limit boxes exclude each other only when one is ticked. Unticking leaves the
    ''' others alone, so all three can end up clear, which BtGravar_Click rejects for Tipo 3.
    ''' </summary>
    Private Sub CkbAnoLectivoCorrente_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbAnoLectivoCorrente.CheckedChanged
        If CkbAnoLectivoCorrente.Checked = True Then
            CkbTodosAnosLectivos.Checked = False
            Me.chkEntreDatas.Checked = False
        End If
    End Sub
    Private Sub CkbTodosAnosLectivos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbTodosAnosLectivos.CheckedChanged
        If CkbTodosAnosLectivos.Checked = True Then
            CkbAnoLectivoCorrente.Checked = False
            Me.chkEntreDatas.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' The three print-type boxes exclude each other. GroupBox2 is shown only for the complete
    ''' record, the one type whose limits are validated.
    ''' </summary>
    Private Sub CkbApenasDisciplinas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbApenasDisciplinas.CheckedChanged
        If CkbApenasDisciplinas.Checked = True Then
            CkbDisciplinasModulos.Checked = False
            CkbRegistoCompleto.Checked = False
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub CkbRegistoCompleto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbRegistoCompleto.CheckedChanged
        If CkbRegistoCompleto.Checked = True Then
            CkbDisciplinasModulos.Checked = False
            CkbApenasDisciplinas.Checked = False
            GroupBox2.Visible = True
        End If
    End Sub

    Private Sub CkbDisciplinasModulos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbDisciplinasModulos.CheckedChanged
        If CkbDisciplinasModulos.Checked = True Then
            CkbRegistoCompleto.Checked = False
            CkbApenasDisciplinas.Checked = False
            GroupBox2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The date pickers panel is visible only while the date-range option is ticked.
    ''' </summary>
    Private Sub chkEntreDatas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEntreDatas.CheckedChanged
        If chkEntreDatas.Checked = True Then
            CkbAnoLectivoCorrente.Checked = False
            CkbTodosAnosLectivos.Checked = False
            PAEntreDatas.Visible = True
        Else
            PAEntreDatas.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Must be called after lDiscHabilitacoes is assigned. The Mostra flags only hide or show
    ''' optional controls; they do not change the validation in BtGravar_Click.
    ''' </summary>
    Public Sub PopulateForm(ByVal FKTurma As Integer,
                            ByVal FKAluno As Integer,
                            ByVal MostraOpcaoTodosAlunos As Boolean,
                            ByVal MostraFCT As Boolean,
                            ByVal MostraPAP As Boolean,
                            ByVal MostraObservacoes As Boolean,
                            ByVal MostraListaDisciplinas As Boolean)
        Dim oServices As New DAL.HabilitacaoService
        Dim ano_1Berio As Integer
        Dim anoLetivoServices As New DAL.CursoServiceNew()
        Dim turmaServices As New DAL.TurmaWebService()
        Dim anoInicialTurma As Integer
        ' The start date defaults to 1 September of the session's school year. For example, an
        ' AnoLectivoInteiro of 2023 gives the string "01-09-2023" for CDateMinha.
        DTPDataInicio.Value = CDateMinha("01-09-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
        DTPDataFim.Value = Date.Now

        chkTodosAlunos.Visible = MostraOpcaoTodosAlunos
        chkFCT.Visible = MostraFCT
        chkPAP.Visible = MostraPAP
        chkObservacoes.Visible = MostraObservacoes
        GBDisciplinas.Visible = MostraListaDisciplinas

        ' Pre-ticked from the student's habilitation, then possibly overridden below.
        chkMediaCursoDecLei139.Checked = oServices.checkHabilitacaoDecLei139(FKAluno)
        'DL139 removido se ano 1º berço
        ano_1Berio = anoLetivoServices.GetAnoLetivoParaPortaria235("", False)
        anoInicialTurma = turmaServices.GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, FKTurma)
        ' When the class's initial course year is the same as or later than the year the service
        ' returns, the DL139 option is forced off and hidden.
        If (anoInicialTurma >= ano_1Berio) Then
            chkMediaCursoDecLei139.Checked = False
            chkMediaCursoDecLei139.Visible = False
        End If

        ' Saves the DataSet the caller supplied, so that unticking the all-students box can
        ' restore it.
        Me._lDiscHabilitacoesInicial = Me._lDiscHabilitacoes
        Me._FkTurma = FKTurma
        PreencheListaDisciplinas()
    End Sub

    Private Sub chkTodosAlunos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodosAlunos.CheckedChanged
        If chkTodosAlunos.Checked = True Then
            Dim oServices As New DAL.HabilitacaoService
            ' A fresh DataSet is built on every tick. Refilling the grid re-ticks every subject,
            ' so earlier unticks are lost.
            _lDiscHabilitacoes = New DataSet
            _lDiscHabilitacoes.Tables.Add(oServices.DaListaDisciplinasHabilitacoesDataTable(Me._FkTurma, 0, ApplicationHelper.GetFromApplication().Escola.ID, ApplicationHelper.GetFromApplication().Escola_Profissional.CodigoMISI, ""))
        Else
            ' Restores the reference saved by PopulateForm. Before PopulateForm runs, that field
            ' holds an empty DataSet with no tables.
            _lDiscHabilitacoes = _lDiscHabilitacoesInicial
        End If
        PreencheListaDisciplinas()

    End Sub

    ''' <summary>
    ''' Classe util para popular dados na parte de imprimir
    ''' </summary>
    Public Class DadosP013ComDisciplina
        ''' <summary>
        ''' 1 means subjects only, 2 means subjects with modules and 3 means complete record, as set
        ''' in BtGravar_Click. Validation there rejects 0.
        ''' </summary>
        Public Property Tipo As Integer
        '  Registo Completo
        Public Property NotasAnoLectivoActual As Boolean
        Public Property EntreDatas As Boolean
        Public Property DataInicio As Date
        Public Property DataFim As Date
        Public Property DsDisciplinas As DataSet
        Public Property AssinaturaDC As Boolean
        Public Property ImpWord As Boolean
        Public Property ImpPaginacao As Boolean
        Public Property SemColunaRubrica As Boolean
        Public Property MediaCursoDL139 As Boolean
        Public Property TodosAlunos As Boolean
        Public Property MostraFCT As Boolean
        Public Property MostraPAP As Boolean
        Public Property MostraObs As Boolean
        Public Property LinhaModulosCorAlternada As Boolean
        Public Property OBSMatriculas As Boolean
        Public Property AssinaturaDTDisciplinas As Boolean
        Public Property MediaEmPontos As Boolean
        Public Property AssinaturaServicosAdministracaoEscolar As Boolean

        ''' <summary>
        ''' Leaves every property at its default: 0, False or Nothing.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(tipo As Integer, notasAnoLectivoActual As Boolean, entreDatas As Boolean,
                       dataInicio As Date, dataFim As Date, dsDisciplinas As DataSet,
                       assinaturaDC As Boolean, impWord As Boolean, impPaginacao As Boolean, semColunaRubrica As Boolean,
                       mediaCursoDL139 As Boolean, todosAlunos As Boolean, mostraFCT As Boolean,
                       mostraPAP As Boolean, mostraObs As Boolean, linhaModulosCorAlternada As Boolean,
                       oBSMatriculas As Boolean,
                       assinaturaDTDisciplinas As Boolean, mediaEmPontos As Boolean, assinaturaServicosAdministracaoEscolar As Boolean)

            Me.Tipo = tipo
            Me.NotasAnoLectivoActual = notasAnoLectivoActual
            Me.EntreDatas = entreDatas
            Me.DataInicio = dataInicio
            Me.DataFim = dataFim
            Me.DsDisciplinas = dsDisciplinas
            Me.AssinaturaDC = assinaturaDC
            Me.ImpWord = impWord
            Me.ImpPaginacao = impPaginacao
            Me.SemColunaRubrica = semColunaRubrica
            Me.MediaCursoDL139 = mediaCursoDL139
            Me.TodosAlunos = todosAlunos
            Me.MostraFCT = mostraFCT
            Me.MostraPAP = mostraPAP
            Me.MostraObs = mostraObs
            Me.LinhaModulosCorAlternada = linhaModulosCorAlternada
            Me.OBSMatriculas = oBSMatriculas
            Me.AssinaturaDTDisciplinas = assinaturaDTDisciplinas
            Me.MediaEmPontos = mediaEmPontos
            Me.AssinaturaServicosAdministracaoEscolar = assinaturaServicosAdministracaoEscolar
        End Sub
    End Class

    ''' <summary>
    ''' Called once, after the form closes, with the validated choices. This is the only way the
    ''' selections leave the form.
    ''' </summary>
    Public PodeImprimir As Action(Of DadosP013ComDisciplina)
End Class
