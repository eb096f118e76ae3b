''' <summary>
''' Popup form where the user picks a start and end date and one absence-type option, then hands
''' those choices back through the PodeImprimir callback. Load sets both date pickers from
''' Data_Minima and Data_Maxima, so the caller must set those properties before the form loads. The
''' four absence check boxes clear each other when checked. On print, the form checks the dates and
''' the option, builds a list of absence codes, closes, and calls the callback.
''' </summary>
Public Class JEscolherDadosP014P
    Inherits InovarMais.Core.Web.FormBase

    ' Usado para enviar os dados de retorno depois de ser fechado o popup
    Public PodeImprimir As Action(Of DateTime, DateTime, List(Of Integer), Boolean, Boolean, Boolean, Boolean, Boolean)

    Private _Data_Minima As DateTime
    ''' <summary>
    ''' Browsable(False) keeps the property out of the designer's property grid, so it is only set
    ''' from code.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property Data_Minima() As DateTime
        Get
            Return _Data_Minima
        End Get
        Set(ByVal value As DateTime)
            _Data_Minima = value
        End Set
    End Property

    Private _Data_Maxima As DateTime
    <System.ComponentModel.Browsable(False)> _
    Public Property Data_Maxima() As DateTime
        Get
            Return _Data_Maxima
        End Get
        Set(ByVal value As DateTime)
            _Data_Maxima = value
        End Set
    End Property

    Public Sub PopulateForm()

    End Sub

    ''' <summary>
    ''' Checking one option clears the other three. Unchecking does nothing, so none may end up
    ''' checked; that case is caught when printing.
    ''' </summary>
    Private Sub CkbTodas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbTodas.CheckedChanged
        If CkbTodas.Checked Then
            CkbInjustificadas.Checked = False
            chkFaltasInjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub CkbInjustificadas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbInjustificadas.CheckedChanged
        If CkbInjustificadas.Checked Then
            CkbTodas.Checked = False
            chkFaltasInjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub chkFaltasInjDisc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFaltasInjDisc.CheckedChanged
        If chkFaltasInjDisc.Checked Then
            CkbTodas.Checked = False
            CkbInjustificadas.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub BtImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        'Valida as datas
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de Informação")
            Exit Sub
        End If

        ' Validação do tipo de falta
        Dim vFaltas As New List(Of Integer)
        ' This check is needed because the exclusive check boxes can all be unchecked.
        If CkbTodas.Checked = False And CkbInjustificadas.Checked = False And chkFaltasInjDisc.Checked = False And chkSemFaltas.Checked = False Then
            MyMsg.W("Não indicou o tipo de faltas", "Impressões")
            Exit Sub
        End If

        ' Select Case True takes the first true case, and only one box can be checked. For
        ' example, chkFaltasInjDisc gives the list {1, 3}. chkSemFaltas has no case, so the list
        ' stays empty and only the Boolean argument carries that choice.
        Select Case True
            Case CkbInjustificadas.Checked
                vFaltas.Add(1)
            Case chkFaltasInjDisc.Checked
                vFaltas.Add(1)
                vFaltas.Add(3)
            Case CkbTodas.Checked
                vFaltas.Add(1)
                vFaltas.Add(3)
                vFaltas.Add(4)
        End Select

        Me.Dispose()
        Me.Close()

        ' The arguments follow the Action's type-parameter order: start, end, codes, then the
        ' period, Word, all-years modules, no-absences and FCT flags.
        If PodeImprimir IsNot Nothing Then PodeImprimir(DTPDataInicio.Value, DTPDataFim.Value, vFaltas, chkPeriodo.Checked, chkWord.Checked, chkbModulosTodosAnos.Checked, chkSemFaltas.Checked, chkFCT.Checked)

    End Sub

    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub EscolherIntervaloDatas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Today's date is compared inclusively with both bounds; outside them, both pickers
        ' start at Data_Minima.
        If Date.Today >= Data_Minima And Date.Today <= Data_Maxima Then
            ' Date.Now includes the time of day, unlike the Date.Today used in the comparison.
            DTPDataInicio.Value = Date.Now
            DTPDataFim.Value = Date.Now
        Else
            DTPDataInicio.Value = Data_Minima
            DTPDataFim.Value = Data_Minima
        End If
    End Sub

    ''' <summary>
    ''' Same exclusivity rule as the other three absence options.
    ''' </summary>
    Private Sub chkSemFaltas_CheckedChanged(sender As Object, e As EventArgs) Handles chkSemFaltas.CheckedChanged
        If chkSemFaltas.Checked Then
            CkbTodas.Checked = False
            chkFaltasInjDisc.Checked = False
            CkbInjustificadas.Checked = False
        End If
    End Sub
End Class
