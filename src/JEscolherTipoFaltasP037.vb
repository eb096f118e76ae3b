' A dialog lets the user pick which absence categories to print, optionally within a date range,
' and passes the choice to a callback the caller supplies. The caller assigns PodeImprimir and
' calls PopulateForm with the allowed bounds before showing the form. The print handler checks the
' selection and the range, collects the Tag of each checked box as an integer, closes the form and
' then calls the callback.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions.Dates
Public Class JEscolherTipoFaltasP037

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Callback arguments are the selected group ids, whether the date filter is on, the start and
    ''' end dates without time, and the Excel checkbox state. If it is Nothing, the form just
    ''' closes.
    ''' </summary>
    Public PodeImprimir As Action(Of List(Of Integer), Boolean, Date, Date, Boolean)
    Private _DataMinima As Date = Nothing
    Private _DataMaxima As Date = Nothing
    ''' <summary>
    ''' The bounds are kept for range validation. The end picker defaults to now, so if DataMaxima
    ''' is before today and the user turns the range on without editing the end date, the print
    ''' handler rejects it.
    ''' </summary>
    Public Sub PopulateForm(DataMinima As Date, DataMaxima As Date)
        _DataMinima = DataMinima
        _DataMaxima = DataMaxima
        Me.DTPDataInicio.Value = DataMinima
        Me.DTPDataFim.Value = Date.Now
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' At least one of the five categories must be ticked.
        If Me.CkbJustificadas.Checked = False And Me.CkbInjustificadas.Checked = False And Me.chkMaterial.Checked = False And Me.chkDisciplinares.Checked = False And Me.chkPontualidade.Checked = False Then
            MyMsg.W("Não indicou o tipo de Faltas", "Impressões")
            Exit Sub
        End If

        Dim _SelGroups As New List(Of Integer)
        ' Bounds are checked only when the range is enabled. Comparisons use .Date, so time of day
        ' is ignored: an end of today 15:30 with a maximum of today passes.
        If chkEntreDatas.Checked Then
            If DTPDataInicio.Value.Date < _DataMinima.Date Then
                MyMsg.W("Validação de Informação", "O intervalo de datas tem que estar compreendido entre '" + To_ddmmyyyy_ZeroPadded(_DataMinima) + "' e '" + To_ddmmyyyy_ZeroPadded(_DataMaxima) + "'.")
                Exit Sub
            End If
            If DTPDataInicio.Value.Date > _DataMaxima.Date Then
                MyMsg.W("Validação de Informação", "O intervalo de datas tem que estar compreendido entre '" + To_ddmmyyyy_ZeroPadded(_DataMinima) + "' e '" + To_ddmmyyyy_ZeroPadded(_DataMaxima) + "'.")
                Exit Sub
            End If
            If DTPDataFim.Value.Date < _DataMinima.Date Then
                MyMsg.W("Validação de Informação", "O intervalo de datas tem que estar compreendido entre '" + To_ddmmyyyy_ZeroPadded(_DataMinima) + "' e '" + To_ddmmyyyy_ZeroPadded(_DataMaxima) + "'.")
                Exit Sub
            End If
            If DTPDataFim.Value.Date > _DataMaxima.Date Then
                MyMsg.W("Validação de Informação", "O intervalo de datas tem que estar compreendido entre '" + To_ddmmyyyy_ZeroPadded(_DataMinima) + "' e '" + To_ddmmyyyy_ZeroPadded(_DataMaxima) + "'.")
                Exit Sub
            End If

            If DTPDataInicio.Value.Date > DTPDataFim.Value.Date Then
                MyMsg.W("Validação de Informação", "A Data de Inicio não pode ser maior do que a Data de Fim.")
                Exit Sub
            End If
        End If
        ' Ids are added in this fixed order, whatever order the boxes appear in. Each Tag must
        ' convert to an integer or CInt throws.
        If Me.CkbInjustificadas.Checked = True Then
            _SelGroups.Add(CInt(Me.CkbInjustificadas.Tag))
        End If
        If Me.CkbJustificadas.Checked = True Then
            _SelGroups.Add(CInt(Me.CkbJustificadas.Tag))
        End If
        If Me.chkDisciplinares.Checked = True Then
            _SelGroups.Add(CInt(Me.chkDisciplinares.Tag))
        End If
        If Me.chkMaterial.Checked = True Then
            _SelGroups.Add(CInt(Me.chkMaterial.Tag))
        End If
        If Me.chkPontualidade.Checked = True Then
            _SelGroups.Add(CInt(Me.chkPontualidade.Tag))
        End If
        ' The callback runs only after the dialog is closed.
        Me.Dispose()
        Me.Close()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(_SelGroups, Me.chkEntreDatas.Checked, Me.DTPDataInicio.Value.Date, Me.DTPDataFim.Value.Date, Me.chkExcel.Checked)
        End If

    End Sub

    Private Sub chkEntreDatas_CheckedChanged(sender As Object, e As EventArgs) Handles chkEntreDatas.CheckedChanged
        ' The date panel is visible only while the filter is active.
        Me.pnlEntreDatas.Visible = Me.chkEntreDatas.Checked
    End Sub
End Class
