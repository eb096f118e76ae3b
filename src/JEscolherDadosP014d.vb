''' <summary>
''' A dialog that collects a date range and a set of print options, then passes them to a callback
''' the caller supplies. Before showing it, the caller sets Data_Minima and Data_Maxima (read on
''' Load to seed both pickers), may call PopulateForm to show or hide two options, and assigns
''' PodeImprimir. Clicking print checks the range, closes the form, then invokes the callback. Three
''' absence-filter boxes are kept mutually exclusive.
''' </summary>
Public Class JEscolherDadosP014d
    Inherits InovarMais.Core.Web.FormBase

#Region "Properties"
    <ComponentModel.Browsable(False)> Public Property Data_Minima As Date

    <ComponentModel.Browsable(False)> Public Property Data_Maxima As Date

#End Region

#Region "Methods"
    Public Sub PopulateForm(ByVal EscondeFaltas As Boolean, ByVal MostraAverbamento As Boolean)
        CkbFaltasDiscplinares.Visible = Not EscondeFaltas
        chkAverbamento.Visible = MostraAverbamento
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Arguments in order: start, end, then the checked states of disciplinary absences,
    ''' unjustified disciplinary absences, Word, averbamento, notes in interval, no absences, FCT
    ''' and hide name; if left unset, printing does nothing.
    ''' </summary>
    Public PodeImprimir As Action(Of Date, Date, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' Equal start and end dates pass; only a start later than the end is rejected.
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de informação")
            Exit Sub
        End If

        Dispose()
        Close()

        'Callback que imprime os controlos de assiduidade
        If (PodeImprimir IsNot Nothing) Then PodeImprimir(DTPDataInicio.Value, DTPDataFim.Value, CkbFaltasDiscplinares.Checked, chkFaltasFInjDisc.Checked, chkWord.Checked, chkAverbamento.Checked, chkNotasNoIntervalo.Checked, chkSemFaltas.Checked, chkFCT.Checked, chkEscondeNome.Checked)



    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)

        Dispose()
        Close()
    End Sub

    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Both comparisons are strict, so if Now equals either bound or falls outside them, both
        ' pickers start at Data_Minima instead.
        If Now > Me.Data_Minima And Now < Me.Data_Maxima Then
            DTPDataInicio.Value = Now
            DTPDataFim.Value = Now
        Else
            DTPDataInicio.Value = Data_Minima
            DTPDataFim.Value = Data_Minima
        End If
    End Sub

    Private Sub CkbFaltasDiscplinares_CheckedChanged(sender As Object, e As EventArgs) Handles CkbFaltasDiscplinares.CheckedChanged
        ' Only checking a box clears the other two. Unchecking does nothing, so at most one of the
        ' three stays checked, and the cleared boxes' own handlers do nothing in turn.
        If CkbFaltasDiscplinares.Checked = True Then
            chkFaltasFInjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub chkFaltasFInjDisc_CheckedChanged(sender As Object, e As EventArgs) Handles chkFaltasFInjDisc.CheckedChanged
        If chkFaltasFInjDisc.Checked = True Then
            CkbFaltasDiscplinares.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub chkSemFaltas_CheckedChanged(sender As Object, e As EventArgs) Handles chkSemFaltas.CheckedChanged
        If chkSemFaltas.Checked = True Then
            chkFaltasFInjDisc.Checked = False
            CkbFaltasDiscplinares.Checked = False
        End If
    End Sub

#End Region
End Class
