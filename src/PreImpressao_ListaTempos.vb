' Lets the user choose how a printed time list is filled, either with fixed hourly slots or with
' the class/teacher/student timetable, and passes that choice into a shared PrePrintDTO. The Load
' handler sets a default, BadDataOn checks that one option is chosen, and Print copies the choice.
' Two info buttons explain each option through ShowMessage.
Imports Gizmox.WebGUI.Forms
Partial Public Class PreImpressao_ListaTempos
    Inherits UserControl
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim erros As New List(Of String)

        ' An error is added only when both buttons are unchecked. The message uses the group box
        ' caption so the user knows which option is missing.
        If Not rbtnHorario.Checked AndAlso Not rbtnFixo.Checked Then
            erros.Add(String.Format("Tem que selecionar uma opção para '{0}'.", gbTitulo.Text))
        End If
        Return erros
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Only rbtnFixo is read, so False here means the timetable option was selected.
        opcoes.ListaTemposFixo = rbtnFixo.Checked
    End Sub


    Private Sub PreImpressao_Cargos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The default is applied only when nothing is selected, so a choice made before Load is
        ' kept.
        If Not rbtnFixo.Checked AndAlso Not rbtnHorario.Checked Then
            rbtnFixo.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Left empty. It exists only to satisfy ImPrePrintable.
    ''' </summary>
    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub

    Private Sub ShowMessage(msg As String)
        MyMsg.W(msg, "")
    End Sub

    Private Sub btnInfoFixo_Click(sender As Object, e As EventArgs) Handles btnInfoFixo.Click
        ShowMessage("A lista de tempos será preenchida com tempos de hora em hora, sendo que os eventos do horário serão posicionados nesses tempos.")
    End Sub

    Private Sub btnInfoHorario_Click(sender As Object, e As EventArgs) Handles btnInfoHorario.Click
        ShowMessage("A lista de tempos será preenchida com o horário da turma/docente/aluno, sendo que os eventos do horário serão posicionados nesses tempos.")
    End Sub
End Class
