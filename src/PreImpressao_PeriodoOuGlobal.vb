' Pre-print options control where the user picks term 1, 2, 3 or the global option. On load it
' preselects the session's current term. BadDataOn requires a selection, and Print writes the
' choice into the PrePrintDTO.
Imports System.Collections.Generic
Imports InovarMais.Reporting.Common
Imports i9.AtividadesExtracurriculares.Business.DTO
Public Class PreImpressao_PeriodoOuGlobal
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Me.DesignMode = False Then gb.SetFormatText(Resources.Lang.Periodo)
    End Sub

    ''' <summary>
    ''' Returns an empty list when any of the four buttons is checked, otherwise a single message
    ''' asking for a selection.
    ''' </summary>
    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim li As New List(Of String)
        If Not (rbt1Periodo.Checked OrElse rbt2Periodo.Checked OrElse rbt3Periodo.Checked OrElse rbtGlobal.Checked) Then
            li.Add(String.Concat("Tem que selecionar um ", Resources.Lang.Periodo.ToLower, "."))
        End If
        Return li
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        ' The session's term is set first as the default, so it is what remains when only the
        ' global button is checked.
        opcoes.Periodo = SessionHelper.GetFromSession.AnoLectivo.Periodo

        opcoes.PeriodoGlobal = rbtGlobal.Checked

        ''----------------Novo código para escolher periodos
        Select Case True
            Case rbt1Periodo.Checked
                opcoes.Periodo = 1
            Case rbt2Periodo.Checked
                opcoes.Periodo = 2
            Case rbt3Periodo.Checked
                opcoes.Periodo = 3
        End Select
    End Sub

    Private Sub PreImpressao_Periodo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A session term other than 1, 2 or 3 leaves every button unchecked, so BadDataOn reports
        ' an error until the user chooses one.
        Select Case SessionHelper.GetFromSession.AnoLectivo.Periodo
            Case 1
                rbt1Periodo.Checked = True
            Case 2
                rbt2Periodo.Checked = True
            Case 3
                rbt3Periodo.Checked = True
        End Select
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
