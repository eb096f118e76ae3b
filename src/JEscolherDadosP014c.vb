''' <summary>
''' A form that collects a date range, one absence type and a set of print options, then passes them
''' to the caller through the PodeImprimir delegate. The four absence checkboxes behave as mutually
''' exclusive, because checking one clears the other three. On print, the range is validated and the
''' absence choice becomes a list of integer codes. The form is then disposed and closed before the
''' delegate runs with twelve arguments. Data_Minima and Data_Maxima should be set before the form
''' loads, because Load uses them to choose the initial picker dates.
''' </summary>
Public Class JEscolherDadosP014c
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Argument order is start, end, absence codes, then the states of chkNotasPorEquivalencia,
    ''' chkPeriodo, chkWord, chkbModulosTodosAnos, chkAverbamento, chkNotasNoIntervalo,
    ''' chkSemFaltas, chkFCT and chkEscondeNome.
    ''' </summary>
    Public PodeImprimir As Action(Of DateTime, DateTime, List(Of Integer), Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Private _Data_Minima As DateTime
    <System.ComponentModel.Browsable(False)>
    Public Property Data_Minima() As DateTime
        Get
            Return _Data_Minima
        End Get
        Set(ByVal Value As DateTime)
            _Data_Minima = Value
        End Set
    End Property
    Private _Data_Maxima As DateTime
    <System.ComponentModel.Browsable(False)>
    Public Property Data_Maxima() As DateTime
        Get
            Return _Data_Maxima
        End Get
        Set(ByVal Value As DateTime)
            _Data_Maxima = Value
        End Set
    End Property

    ''' <summary>
    ''' Hiding chkAverbamento does not clear it, so its checked state is still passed to
    ''' PodeImprimir.
    ''' </summary>
    Public Sub PopulateForm(ByVal MostraAverbamento As Boolean)
        chkAverbamento.Visible = MostraAverbamento
    End Sub

    ''' <summary>
    ''' Unchecking does nothing here, so all four absence boxes can end up clear, and
    ''' BtImprimir_Click rejects that case.
    ''' </summary>
    Private Sub CkbTodas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbTodas.CheckedChanged
        If (CkbTodas.Checked) Then
            CkbInjustificadas.Checked = False
            chkFaltasInjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub CkbInjustificadas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbInjustificadas.CheckedChanged
        If (CkbInjustificadas.Checked) Then
            CkbTodas.Checked = False
            chkFaltasInjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub chkFaltasInjDisc_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFaltasInjDisc.CheckedChanged
        If (chkFaltasInjDisc.Checked) Then
            CkbTodas.Checked = False
            CkbInjustificadas.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de Informação")
            Exit Sub
        End If

        Dim aux = New List(Of Integer)
        ' If only chkSemFaltas is checked, no Select case below matches and aux stays empty. The
        ' choice then reaches the caller through the chkSemFaltas flag instead.
        If Not (CkbTodas.Checked) And Not (CkbInjustificadas.Checked) And Not chkFaltasInjDisc.Checked And Not chkSemFaltas.Checked Then
            MyMsg.W("Não indicou o tipo de faltas", "Impressões")
            Exit Sub
        Else
            ' The first true case wins. CkbInjustificadas gives {1}, chkFaltasInjDisc gives {1,
            ' 3}, and CkbTodas gives {1, 3, 4}.
            Select Case True
                Case CkbInjustificadas.Checked
                    aux.Add(1)
                Case chkFaltasInjDisc.Checked
                    aux.Add(1)
                    aux.Add(3)
                Case CkbTodas.Checked
                    aux.Add(1)
                    aux.Add(3)
                    aux.Add(4)
            End Select
        End If


        MyBase.Dispose()
        MyBase.Close()

        ' When no delegate is assigned, clicking print only closes the form.
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(DTPDataInicio.Value, DTPDataFim.Value, aux, chkNotasPorEquivalencia.Checked, chkPeriodo.Checked, chkWord.Checked, chkbModulosTodosAnos.Checked, chkAverbamento.Checked, chkNotasNoIntervalo.Checked, chkSemFaltas.Checked, chkFCT.Checked, chkEscondeNome.Checked)
        End If

    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        MyBase.Dispose()
        MyBase.Close()
    End Sub

    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Today's date is compared inclusively with both bounds; outside them, both pickers start
        ' at Data_Minima. If neither property is set, both are DateTime.MinValue and the pickers
        ' start at MinValue.
        If DateTime.Today >= Data_Minima And DateTime.Today <= Data_Maxima Then
            DTPDataInicio.Value = DateTime.Now
            DTPDataFim.Value = DateTime.Now
        Else
            DTPDataInicio.Value = Data_Minima
            DTPDataFim.Value = Data_Minima
        End If
    End Sub


    ''' <summary>
    ''' Same exclusivity rule as the other three absence handlers.
    ''' </summary>
    Private Sub chkSemFaltas_CheckedChanged(sender As Object, e As EventArgs) Handles chkSemFaltas.CheckedChanged
        If (chkSemFaltas.Checked) Then
            CkbTodas.Checked = False
            chkFaltasInjDisc.Checked = False
            CkbInjustificadas.Checked = False
        End If
    End Sub
End Class
