' A yes/no control that copies the state of the yes button into the option to show the print date;
' it never reports errors and ignores optional parameters.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Partial Public Class PreImpressao_MostrarDataImpressao
    Inherits UserControl
    Implements ImPrePrintable
		
    Public Sub New()
    
        ' O tempo de projecto requer esta chamada.
        InitializeComponent()
			
    End Sub
		
    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        ' Any state other than yes being checked gives False.
        opcoes.MostraDataImpressao = rbtnSim.Checked
      
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
