' A dialog where the user picks which kind of absences to print, along with output and period
' options, and hands the choice back through the PodeImprimir callback. PopulateForm must run
' before the form is used: it sets which options are visible, stores the school year, turma and
' semester flag, and fills the moments combo when semesters are used. The CheckedChanged handlers
' make the four absence-type boxes exclusive, and Word and Excel likewise. BtImprimir_Click checks
' the input, turns it into type codes and a date range, closes the form, then invokes the
' callback.
Imports InovarMais.Core.Helpers
Imports InovarDal
Imports InovarMais.Core.Shared

Public Class JEscolherTipoFaltas
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Arguments in order: absence type codes, Word, Excel, averbamento, FCT, unassessed final
    ''' modules, grades in period, no absences, period start, period end, moment name, hide name,
    ''' alternating lines. If it is Nothing, printing just closes the dialog.
    ''' </summary>
    Public PodeImprimir As Action(Of List(Of Integer), Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, DateTime, DateTime, String, Boolean, Boolean)
    Dim _UsaSemestres As Boolean = False
    Dim _AnoLetivoInteiro As Integer = 0
    ''' <summary>
    ''' Kept so BtImprimir_Click can find the selected moment by Id. The active entry's Designacao
    ''' is changed in place.
    ''' </summary>
    Dim _momentos_momentos As List(Of IdentOrmModel.OrganizacaoPeriodo) = Nothing
    Dim _FKTurma As Integer = 0


    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unchecking never checks another box, so all four can end up unchecked. BtImprimir_Click
    ''' rejects that case.
    ''' </summary>
    Private Sub CkbTodas_CheckedChanged(sender As Object, e As EventArgs) Handles CkbTodas.CheckedChanged
        If CkbTodas.Checked Then
            CkbInjustificadas.Checked = False
            chkFaltasInjDisci.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub CkbInjustificadas_CheckedChanged(sender As Object, e As EventArgs) Handles CkbInjustificadas.CheckedChanged
        If CkbInjustificadas.Checked Then
            CkbTodas.Checked = False
            chkFaltasInjDisci.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub chkFaltasInjDisci_CheckedChanged(sender As Object, e As EventArgs) Handles chkFaltasInjDisci.CheckedChanged
        If chkFaltasInjDisci.Checked Then
            CkbTodas.Checked = False
            CkbInjustificadas.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Public Sub PopulateForm(MostraAverbamento As Boolean, MostraExcel As Boolean, MostraFCT As Boolean, MostraModulosFinalizados As Boolean, TituloOpcaoFCT As String, USaSemestres As Boolean, FKTurma As Integer, mostraImprimirComLinhasAgrupadas As Boolean)
        chkAverbamento.Visible = MostraAverbamento
        chkExcel.Visible = MostraExcel
        chkFCT.Visible = MostraFCT
        chkFCT.Text = TituloOpcaoFCT
        chkModulosFinaisNaoAvaliados.Visible = MostraModulosFinalizados
        chkImprimirLinhasAlternadas.Visible = mostraImprimirComLinhasAgrupadas

        _AnoLetivoInteiro = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro
        _UsaSemestres = USaSemestres
        _FKTurma = FKTurma
        ' Without semesters the combo stays hidden and no dates are computed.
        If _UsaSemestres Then
            PreencheComboMomentos()
            cmbMomentos.Visible = True
        End If

    End Sub

    Private Sub PreencheComboMomentos()
        Dim ativofid As Integer
        Dim jdados As New MomentosDeAvaliacaoHelper(_FKTurma, AppItem.Pauta)
        ' Without config the list stays Nothing and the combo empty but visible. Printing then
        ' stops at the missing-moment warning.
        If jdados.HasConfig Then

            _momentos_momentos = jdados.GetAllMomentosParaMenu().momentos

            ativofid = jdados.GetMomentoAtivo().Id
            'n usa IFS (objetos ou notas) > atribui averbamento Só aos mesmos
            chkAverbamento.Visible = jdados.GetMomentoAtivo().PeriodoClassico = 3
            Dim nativo = _momentos_momentos.FirstOrDefault(Function(x) x.Id = ativofid)
            If nativo IsNot Nothing Then
                ' The suffix lives on the shared object, so BtImprimir_Click strips it before
                ' passing the name on.
                nativo.Designacao &= " (ativo)"
            End If
            cmbMomentos.DataSource = _momentos_momentos
            cmbMomentos.DisplayMember = "Designacao"
            cmbMomentos.ValueMember = "Id"
            cmbMomentos.SelectedValue = ativofid
        End If

    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If Not CkbTodas.Checked And Not CkbInjustificadas.Checked And Not chkFaltasInjDisci.Checked And Not chkSemFaltas.Checked Then
            MyMsg.W("Não indicou o tipo de faltas", "Impressões")
            Exit Sub
        End If

        Dim ltipofaltas As New List(Of Integer)
        ' Select Case True takes the first checked box, and only one can be checked. Todas gives
        ' {1,3,4}. chkSemFaltas matches no case and leaves the list empty.
        Select Case True
            Case CkbInjustificadas.Checked
                ltipofaltas.Add(1)
            Case chkFaltasInjDisci.Checked
                ltipofaltas.Add(1)
                ltipofaltas.Add(3)
            Case CkbTodas.Checked
                ltipofaltas.Add(1)
                ltipofaltas.Add(3)
                ltipofaltas.Add(4)
        End Select

        Dim dtPeriodoIni As New Date
        Dim dtPeriodoFim As New Date
        Dim designacaoMomento As String = ""

        If _UsaSemestres Then
            If cmbMomentos.Visible AndAlso cmbMomentos.SelectedItem Is Nothing Then
                MyMsg.W("Não indicou o momento", "Impressões")
                Exit Sub
            End If
            Dim mfid As Integer = cmbMomentos.SelectedValue
            Dim momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo = _momentos_momentos.FirstOrDefault(Function(x) x.Id = mfid)
            ' By default the range is cumulative, starting at the first moment in the list.
            dtPeriodoIni = _momentos_momentos.First.Inicio

            Dim jdados As New MomentosDeAvaliacaoHelper(_FKTurma, AppItem.Pauta)
            ' Item2 of the helper's result is the end date. When PeriodoClassico is 3 it is
            ' replaced below by 31 August of the following year; an AnoLetivoInteiro of N gives 31
            ' August of N+1.
            dtPeriodoFim = jdados.GetInicioMomentoAtivoFimProximo(momento).Item2
            If momento.PeriodoClassico = 3 Then
                dtPeriodoFim = New Date(_AnoLetivoInteiro + 1, 8, 31).Date
            End If

            ' With this option the range covers only the selected moment.
            If chkNotasNoPeriodo.Checked = True Then
                dtPeriodoIni = momento.Inicio
            End If
            designacaoMomento = Replace(momento.Designacao, " (ativo)", "")
        End If

        ' The dialog closes before the callback runs.
        Me.Dispose()
        Me.Close()
        If IsNothing(PodeImprimir) = False Then PodeImprimir.Invoke(ltipofaltas, chkWord.Checked, chkExcel.Checked, chkAverbamento.Checked, chkFCT.Checked, chkModulosFinaisNaoAvaliados.Checked, chkNotasNoPeriodo.Checked, chkSemFaltas.Checked, dtPeriodoIni, dtPeriodoFim, designacaoMomento, chkEscondeNome.Checked, chkImprimirLinhasAlternadas.Checked)
    End Sub

    Private Sub chkSemFaltas_CheckedChanged(sender As Object, e As EventArgs) Handles chkSemFaltas.CheckedChanged
        If chkSemFaltas.Checked Then
            CkbTodas.Checked = False
            chkFaltasInjDisci.Checked = False
            CkbInjustificadas.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Word and Excel exclude each other, but both may be left unchecked.
    ''' </summary>
    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked Then
            chkExcel.Checked = False
        End If
    End Sub

    Private Sub chkExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcel.CheckedChanged
        If chkExcel.Checked Then
            chkWord.Checked = False
        End If

    End Sub
End Class
