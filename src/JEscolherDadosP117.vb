''' <summary>
''' Collects report print options from checkboxes and a date range, then passes them to the
''' caller-supplied PodeImprimir callback. PopulateForm should run first: it sets default dates from
''' the session's school year and may lock some options. CheckedChanged handlers keep the ordering
''' pair and the signature pair mutually exclusive. On print, the form closes before the callback
''' receives all fourteen values.
''' </summary>
Public Class JEscolherDadosP117
    Inherits InovarMais.Core.Web.FormBase

    'Parametros: Ordenar disciplina, data da medida, incluir faltas just por recuperar, incluir faltas inj por recuperar, 
    'todos os anos do curso?, todos os alunos da turma?, assinatura aluno/ee/dc, descrição. assinatura, signatura do orgão de gestão?
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Date, Date, Boolean, Boolean)

    Private Sub BtGravar_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click
        ' The date order is checked only when the range filter is on.
        If chkEntreDatas.Checked Then
            ' Comparing .Date ignores time of day, so 5 March 10:00 to 5 March 09:00 still passes.
            If DTPDataInicio.Value.Date > DTPDataFim.Value.Date Then
                MyMsg.Print("O Intervalo de datas é inválido")
                Exit Sub
            End If
        End If

        Me.Dispose()
        Me.Close()

        ' If no callback is set, the form just closes and nothing prints.
        If PodeImprimir IsNot Nothing Then
            ' The argument order must match the Action's parameter order. Both dates are sent even
            ' when chkEntreDatas is off, so the receiver must check the tenth flag.
            PodeImprimir(chkOrdenarDisciplina.Checked, chkOrdenarPorDataMedida.Checked, chkFaltasFJPorRecuperar.Checked, chkFaltasFIPorRecuperar.Checked, chkTodosAnos.Checked, chkTodosAlunos.Checked,
                         chkAssinaturaAlunoEEDC.Checked, chkDescricaoMedida.Checked, chkAssinaturaOrgaoGest.Checked, chkEntreDatas.Checked, DTPDataInicio.Value.Date, DTPDataFim.Value.Date, chkAssinaturaAlunoDocente.Checked, chkDisciplinaSel.Checked)
        End If
    End Sub

    Public Sub PopulateForm(isProfissional As Boolean, BloqueiaOpcoes As Boolean)
        If isProfissional Then
            Me.DTPDataInicio.Value = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInicio1Periodo.Date

            ' The lock applies only on the professional path. It forces discipline selection on
            ' and disables two signature options.
            If BloqueiaOpcoes Then
                Me.chkDisciplinaSel.Checked = True
                Me.chkDisciplinaSel.Enabled = False
                Me.chkAssinaturaAlunoEEDC.Enabled = False
                Me.chkAssinaturaOrgaoGest.Enabled = False
            End If
        Else
            Me.DTPDataInicio.Value = SessionHelper.GetFromSession.AnoLectivo.Inicio1PGlobal.Date
        End If

        ' The end date defaults to today, so the default range runs from the year's start to
        ' today.
        Me.DTPDataFim.Value = Date.Now.Date
    End Sub

    Private Sub chkOrdenarDisciplina_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOrdenarDisciplina.CheckedChanged
        ' Unchecking one box never checks the other, so both can be off but never both on.
        If chkOrdenarDisciplina.Checked Then
            chkOrdenarPorDataMedida.Checked = False
        End If
    End Sub

    Private Sub chkOrdenarPorDataMedida_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOrdenarPorDataMedida.CheckedChanged
        If chkOrdenarPorDataMedida.Checked Then
            chkOrdenarDisciplina.Checked = False
        End If
    End Sub

    Private Sub chkEntreDatas_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEntreDatas.CheckedChanged
        ' The date pickers are shown only while the range filter is on.
        pnlDatas.Visible = chkEntreDatas.Checked
    End Sub

    Private Sub chkAssinaturaAlunoEEDC_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAssinaturaAlunoEEDC.CheckedChanged
        If chkAssinaturaAlunoEEDC.Checked Then
            chkAssinaturaAlunoDocente.Checked = False
        End If
    End Sub

    Private Sub chkAssinaturaAlunoDocente_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAssinaturaAlunoDocente.CheckedChanged
        If chkAssinaturaAlunoDocente.Checked Then
            chkAssinaturaAlunoEEDC.Checked = False
        End If
    End Sub

End Class
