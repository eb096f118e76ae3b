' Lets the user pick one of three periods with radio buttons, preselected on load from the
' session's school-year period. BadDataOn reports an error when no button is checked. Print writes
' 1, 2 or 3 into the options object, and GetSelected returns the same number without the options
' object.
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarMais.Core
Imports InovarMais.Core.Web

Public Class PreImpressao_Periodo
    Inherits UserControlBase
    Implements ImPrePrintable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The localized group caption is applied only at run time, not in the designer.
        If Not IsInDesignMode Then
            gb.SetFormatText(Resources.Lang.Periodo)
        End If
    End Sub


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim rv As New List(Of String)
        If Not rbt1Periodo.Checked AndAlso Not rbt2Periodo.Checked AndAlso Not rbt3Periodo.Checked Then
            rv.Add("Tem que selecionar um " & Resources.Lang.Periodo.ToLower & ".")
        End If

        Return rv
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' The first checked button wins; if none is checked, Periodo keeps whatever value the
        ' options object already had.
        Select Case True
            Case rbt1Periodo.Checked
                opcoes.Periodo = 1
            Case rbt2Periodo.Checked
                opcoes.Periodo = 2
            Case rbt3Periodo.Checked
                opcoes.Periodo = 3
        End Select
    End Sub

    Public Function GetSelected() As Integer
        Select Case True
            Case rbt1Periodo.Checked
                Return 1
            Case rbt2Periodo.Checked
                Return 2
            Case rbt3Periodo.Checked
                Return 3
            ' 0 marks that no period is chosen, the same case BadDataOn rejects.
            Case Else
                Return 0
        End Select
    End Function

    Private Sub PreImpressao_Periodo_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' A session period outside 1 to 3 leaves every button unchecked, so BadDataOn fails until
        ' the user picks one.
        Select Case SessionHelper.GetFromSession().AnoLectivo.Periodo
            Case 1
                rbt1Periodo.Checked = True
            Case 2
                rbt2Periodo.Checked = True
            Case 3
                rbt3Periodo.Checked = True
        End Select
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
