' Shows a dialog where the user picks an evaluation moment or term, some print options and
' students of one class, then passes those choices to a caller-supplied callback. PopulateForm
' must run first. It sets which options are visible, builds the moment or term selector and fills
' the student grid through FillAlunos. BtImprimir_Click repeats the same semester-versus-term
' test, checks the selection and closes the form. It then gives a DadosSinteses object to
' PodeImprimir, reading back the sMomento helper that PopulateForm created.
Imports EnsinoBasico.Vars
Imports Gizmox.WebGUI.Forms
Imports i9.Services
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.Profissional
Imports InovarServices.Profissional.P051
Public Class JEscolherDadosSinteses
    Inherits InovarMais.Core.Web.FormBase


    ''' <summary>
    ''' Receives the chosen options; if left as Nothing, pressing print only closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of DadosSinteses)

    ''' <summary>
    ''' Read by PopulateForm, so mostraMoradaEE has to be set before that call to take effect.
    ''' </summary>
    Private _mostraMoradaEE As Boolean

    ''' <summary>
    ''' Created for the chosen class in PopulateForm and reused by BtImprimir_Click, which assumes
    ''' PopulateForm already ran.
    ''' </summary>
    Private sMomento As MomentosDeAvaliacaoHelper

    <System.ComponentModel.Browsable(False)>
    Public Property mostraMoradaEE As Boolean
        Get
            Return _mostraMoradaEE
        End Get
        Set(ByVal value As Boolean)
            _mostraMoradaEE = value
        End Set
    End Property


    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Public Sub PopulateForm(ImpressaoP051d As Boolean, MostraValidacaoDatas As Boolean, MostraTodasDisciplinas As Boolean, idTurma As Integer, FKAlunoSelecionado As Integer, TextoOpcaoFCTPAP As String)

        ' Both selector panels start hidden so that the branch below shows exactly one.
        pnlSemestre.Visible = False
        pnlPeriodo.Visible = False

        chkMoradaEE.Visible = mostraMoradaEE
        chk_UsarDatasDoInicioPercurso.Visible = MostraValidacaoDatas
        chkTodasDisciplinas.Visible = MostraTodasDisciplinas
        chkFCTPAP.Text = TextoOpcaoFCTPAP


        ' P051d mode hides these options whatever the flags above say, including the address
        ' option enabled by mostraMoradaEE.
        If ImpressaoP051d Then
            chkComAvaliacaoQualit.Visible = False
            chkDificuldades.Visible = False
            chkEstrategias.Visible = False
            chkMoradaEE.Visible = False
            chkMostraOBS_DT.Visible = False
            chkMostraOBS_Docente.Visible = False
            chkSoComNotas.Visible = False
        End If


        sMomento = New MomentosDeAvaliacaoHelper(idTurma, InovarMais.Core.[Shared].AppItem.Alunos)

        ' Semester mode needs a school using semesters this year and a moment configuration for
        ' the class; BtImprimir_Click uses the same test, so both must stay in step.
        If SingularCases.EscolaUsaSemestres(SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro) AndAlso sMomento.HasConfig Then

            pnlSemestre.Visible = True
            Me.lblMomento.SetFormatText("Momento de avaliação:")
            Dim dt As New DataTable()
            dt.SetStructure()

            ' Each row pairs a moment's Id with its designation; the print handler matches the
            ' combo's selected value back against these Ids.
            sMomento.
                GetAllMomentosParaMenu().
                momentos.
                ForEach(Sub(x)
                            dt.Rows.Add(x.Id, x.Designacao)
                        End Sub)

            cmbMomento.SetDataSource(dt, "Key", "Value")

            ' Preselects the active moment; the annotation option appears only when that moment
            ' maps to classic period 3, mirroring the term branch.
            cmbMomento.SelectedValue = sMomento.GetMomentoAtivo.Id

            chkAverbamento.Visible = sMomento.GetMomentoAtivo.PeriodoClassico = 3

        Else

            pnlPeriodo.Visible = True

            ' The session's active term picks the radio button; a value outside 1 to 3 checks
            ' none, so printing will warn that no term was chosen.
            Select Case SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoPeriodoActivo
                Case 1
                    rbt1P.Checked = True
                Case 2
                    rbt2P.Checked = True
                Case 3
                    rbt3P.Checked = True
                    chkAverbamento.Visible = True
            End Select

        End If

        ' From 2021 on, qualitative evaluation is hidden and unchecked, so it is passed as False
        ' even when the P051d branch did not run.
        If SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro >= 2021 Then
            chkComAvaliacaoQualit.Checked = False
            chkComAvaliacaoQualit.Visible = False
        End If

        FillAlunos(idTurma, FKAlunoSelecionado)

    End Sub


    Private Sub FillAlunos(ByVal idTurma As Integer, FKAlunoSelecionado As Integer)

        Me.Cursor = Cursors.WaitCursor

        DGSeleccaoAlunoMatriculas.Clear()

        Dim ls = New DAL.TurmaWebService().GetListaAlunosTurma_InovarAlunos(idTurma)

        Dim lst As New List(Of DTOAlunoTurma_InovarAlunos)

        ' With this config flag on, students are sorted by name, otherwise by order number.
        If ApplicationHelper.GetFromApplication.Config_profissional.NumPautaTurmaProcesso Then
            lst = ls.OrderBy(Function(x) x._NomeAluno).ToList
        Else
            lst = ls.OrderBy(Function(x) x._NumOrdem).ToList
        End If

        For Each dtoAluno In lst

            Dim Nome = dtoAluno._NomeAluno

            ' Only the student whose id equals FKAlunoSelecionado starts ticked; an id not in the
            ' list ticks nobody.
            Dim Selecionado As Boolean = (FKAlunoSelecionado = dtoAluno._FKAluno)

            ' An empty enrolment status is shown as "X".
            DGSeleccaoAlunoMatriculas.Rows.Add(dtoAluno._NumOrdem, Nome, If(dtoAluno._SituacaoMatricula = "", "X", dtoAluno._SituacaoMatricula), dtoAluno._Processo, Selecionado)

            Dim ultLin As DataGridViewRow = DGSeleccaoAlunoMatriculas.Rows(DGSeleccaoAlunoMatriculas.Rows.Count - 1)

            ' BtImprimir_Click casts this Tag back to DTOAlunoTurma_LandaRia, so every row must
            ' carry one.
            ultLin.Tag = dtoAluno

            ultLin.Cells(dgtImprimir.Name).ToolTipText = "Imprimir"

        Next

        ' The select-all checkbox is moved only for lists of 16 students or fewer.
        If lst.Count <= 16 Then
            chkTodos.Left = 759
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        Dim qtSemestre As Integer = 0
        Dim momento As OrganizacaoPeriodo = Nothing

        ' Only one of momento and qtSemestre ends up meaningful: in semester mode qtSemestre stays
        ' 0, otherwise momento stays Nothing.
        If SingularCases.EscolaUsaSemestres(SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro) AndAlso sMomento.HasConfig Then

            ' With nothing selected, CInt of Nothing gives 0, so normally no moment matches and
            ' the warning below fires.
            momento = sMomento.
                GetAllMomentosParaMenu().
                momentos.
                FirstOrDefault(Function(x) x.Id = CInt(Me.cmbMomento.SelectedValue))

            If momento Is Nothing Then
                MyMsg.W("Não indicou o momento de avaliação", "Impressões")
                Exit Sub
            End If

        Else

            ' Takes the first checked radio button; for example, rbt2P gives qtSemestre 2.
            Select Case True
                Case rbt1P.Checked
                    qtSemestre = 1
                Case rbt2P.Checked
                    qtSemestre = 2
                Case rbt3P.Checked
                    qtSemestre = 3
            End Select

            If qtSemestre = 0 Then
                MyMsg.W("Não indicou o período", "Impressões")
                Exit Sub

            End If

        End If


        Dim lstAlunosMarcados As New List(Of DTOListaAlunosDirectorTurma)

        For Each rowAluno As DataGridViewRow In DGSeleccaoAlunoMatriculas.Rows

            If rowAluno.Cells(dgtImprimir.Name).Value Then

                Dim rb As DTOAlunoTurma_InovarAlunos = rowAluno.Tag

                ' Copies each ticked row's Tag into the list type that DadosSinteses expects.
                lstAlunosMarcados.Add(New DTOListaAlunosDirectorTurma(rb._NumOrdem, rb._FKAluno, rb._NomeAluno, rb._Idade, rb._Processo, rb._IDMatricula))

            End If

        Next

        If lstAlunosMarcados.Count = 0 Then
            MyMsg.W("Não indicou nenhum aluno", "Impressões")
            Exit Sub
        End If

        ' The form closes before the options are packaged and given to the callback.
        Me.Dispose()
        Me.Close()


        ' The arguments are positional, so their order must match the DadosSinteses constructor.
        Dim misDados As New DadosSinteses(lstAlunosMarcados _
                                          , chkMoradaEE.Checked _
                                          , chkComAvaliacaoQualit.Checked _
                                          , chkMostraOBS_DT.Checked _
                                          , qtSemestre _
                                          , chkSoComNotas.Checked _
                                          , chkAssinaturaEE.Checked _
                                          , chkWord.Checked _
                                          , chk_UsarDatasDoInicioPercurso.Checked _
                                          , chkMostraOBS_Docente.Checked _
                                          , chkFCTPAP.Checked _
                                          , chkEstrategias.Checked _
                                          , chkDificuldades.Checked _
                                          , chkTodasDisciplinas.Checked _
                                          , chkAverbamento.Checked _
                                          , chkMostraDominios.Checked _
                                          , chkNotasDominios.Checked _
                                          , chkAvalGlobal.Checked
                                          )

        misDados.Momento = momento

        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(misDados)
        End If


    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged

        ' The grid stays hidden while every row's tick is overwritten.
        DGSeleccaoAlunoMatriculas.Visible = False

        For Each rowCurso As DataGridViewRow In DGSeleccaoAlunoMatriculas.Rows

            rowCurso.Cells(dgtImprimir.Name).Value = chkTodos.Checked

        Next

        DGSeleccaoAlunoMatriculas.Visible = True

    End Sub

    Private Sub chkMostraDominios_CheckedChanged(sender As Object, e As EventArgs) Handles chkMostraDominios.CheckedChanged

        ' Domain grades can be chosen only when domains are shown; unticking domains also clears
        ' the grades option.
        If chkMostraDominios.Checked Then
            chkNotasDominios.Enabled = True
        Else
            chkNotasDominios.Checked = False
            chkNotasDominios.Enabled = False
        End If

    End Sub
End Class
