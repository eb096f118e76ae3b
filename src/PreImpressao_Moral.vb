' Asks the user a yes/no question and writes the answer to the Moral print option. When the
' application configuration does not allow Word printing, loading forces the yes choice.
Imports InovarDal
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms
Imports InovarServices

Public Class PreImpressao_Moral
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)

    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        ' If neither button is checked, Moral is left unchanged.
        If rbtNao.Checked Then
            opcoes.Moral = False
        Else
            If rbtSim.Checked Then
                opcoes.Moral = True
            End If
        End If

    End Sub

    Private Sub PreImpressao_PDF_DOC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim app = ApplicationHelper.GetFromApplication()

        If Not app.Config.PermiteImpressaoWord Then
            Me.rbtSim.Checked = True
            Me.rbtNao.Checked = False
        End If
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
