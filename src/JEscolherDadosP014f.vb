' Dialog that collects a date range and report options, then hands them to the caller through the
' PodeImprimir callback. The caller sets Data_Minima and Data_Maxima before the form loads, and
' the Load handler uses them to choose the starting dates. The CheckedChanged handlers keep the
' four absence-filter boxes mutually exclusive, and Word and Excel mutually exclusive. On print,
' the dates are checked, the absence boxes become a list of integer codes, the form closes, and
' the callback receives thirteen values.
Imports Gizmox.WebGUI.Forms


Public Class JEscolherDadosP014f
    ''' <summary>
    ''' Arguments arrive in this order: start date, end date, filter codes, then ten Booleans in the
    ''' order of the Invoke call in BtImprimir_Click. The field may be Nothing, in which case
    ''' printing just closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of DateTime, DateTime, List(Of Integer), Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    ''' <summary>
    ''' Only visibility changes here; a hidden chkAverbamento still passes its Checked value to the
    ''' callback.
    ''' </summary>
    Public Sub PopulateForm(ByVal MostraAverbamento As Boolean)
        chkAverbamento.Visible = MostraAverbamento
    End Sub

    ''' <summary>
    ''' Checking a box clears the other three, while unchecking does nothing, so all four may end up
    ''' clear. The cleared boxes raise their own handlers, but those act only when checked, so no
    ''' loop occurs.
    ''' </summary>
    Private Sub CkbTodas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbTodas.CheckedChanged
        If CkbTodas.Checked Then
            CkbInjustificadas.Checked = False
            chkFaltasFinjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub CkbInjustificadas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkbInjustificadas.CheckedChanged
        If CkbInjustificadas.Checked Then
            CkbTodas.Checked = False
            chkFaltasFinjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub

    Private Sub BtImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click


        'Validacao das datas
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de informação")
            Return
        End If


        Dim FiltrosFaltas As New List(Of Integer)

        ' Select Case True takes the first checked box in this order. For example, Todas gives {1,
        ' 3, 4} and Injustificadas gives {1}. chkSemFaltas or no box leaves the list empty;
        ' chkSemFaltas is passed on separately as its own Boolean.
        Select Case True
            Case CkbInjustificadas.Checked
                FiltrosFaltas.Add(1)
            Case chkFaltasFinjDisc.Checked
                FiltrosFaltas.Add(1)
                FiltrosFaltas.Add(3)
            Case CkbTodas.Checked
                FiltrosFaltas.Add(1)
                FiltrosFaltas.Add(3)
                FiltrosFaltas.Add(4)
        End Select

        Dispose()
        Close()

        PodeImprimir?.Invoke(DTPDataInicio.Value, DTPDataFim.Value, FiltrosFaltas, chkNotasPorEquivalencia.Checked, chkPeriodo.Checked, chkWord.Checked, chkExcel.Checked, chkbModulosAnosAnteriores.Checked, chkAverbamento.Checked, chkSemFaltas.Checked, chkFCT.Checked, chkEscondeNome.Checked, chkTodosModulos.Checked)


    End Sub

    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dispose()
        Close()
    End Sub

    Private Sub EscolherIntervaloDatas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set Data_Minima and Data_Maxima before the form loads. Today's date is compared
        ' inclusively with both bounds; outside them, both pickers start at Data_Minima.
        If DateTime.Today >= Data_Minima And DateTime.Today <= Data_Maxima Then
            ' Now keeps the time of day, while the range test above uses Today, which is midnight.
            DTPDataInicio.Value = DateTime.Now()
            DTPDataFim.Value = DateTime.Now()
        Else
            DTPDataInicio.Value = Data_Minima
            DTPDataFim.Value = Data_Minima
        End If
    End Sub
    ''' <summary>
    ''' If never set, this stays at DateTime.MinValue.
    ''' </summary>
    Private pData_Minima As DateTime
    ''' <summary>
    ''' Browsable(False) hides the property from the designer's property grid, so it can be set only
    ''' in code.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property Data_Minima() As DateTime
        Get
            Return Me.pData_Minima
        End Get
        Set(ByVal value As DateTime)
            Me.pData_Minima = value
        End Set
    End Property
    Private pData_Maxima As DateTime
    <System.ComponentModel.Browsable(False)>
    Public Property Data_Maxima As DateTime
        Get
            Return Me.pData_Maxima
        End Get
        Set(ByVal value As DateTime)
            Me.pData_Maxima = value
        End Set
    End Property

    Private Sub chkFaltasFinjDisc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFaltasFinjDisc.CheckedChanged
        If chkFaltasFinjDisc.Checked Then
            CkbTodas.Checked = False
            CkbInjustificadas.Checked = False
            chkSemFaltas.Checked = False
        End If

    End Sub

    Private Sub chkSemFaltas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSemFaltas.CheckedChanged
        If chkSemFaltas.Checked Then
            CkbTodas.Checked = False
            chkFaltasFinjDisc.Checked = False
            CkbInjustificadas.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Word and Excel exclude each other, but both may be left unchecked.
    ''' </summary>
    Private Sub chkWord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWord.CheckedChanged

        If chkWord.Checked Then
            chkExcel.Checked = False
        End If

    End Sub

    Private Sub chkExcel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExcel.CheckedChanged
        If chkExcel.Checked Then
            chkWord.Checked = False
        End If
    End Sub
End Class
