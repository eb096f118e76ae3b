Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Web.Extensions.UI

    Public Module GrelhasExtensoes

        ''' <summary>Makes the column a narrow column of file buttons: each cell shows the file icon, with no heading.</summary>
        <Extension>
        Public Sub SetBtFileTemplate(ByVal coluna As Gizmox.WebGUI.Forms.DataGridViewImageColumn)
            coluna.HeaderText = ""
            coluna.Width = 32
            coluna.ToolTipText = "Descarregar"
            coluna.DefaultCellStyle.NullValue = New Gizmox.WebGUI.Common.Resources.IconResourceHandle("file.png").ToImage()
        End Sub

    End Module

End Namespace
