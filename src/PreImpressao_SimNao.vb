' Shows a captioned yes/no choice and forwards it through a callback. OpcionalMethod sets the
' caption, an optional callback and an optional initial answer. Print calls the callback with the
' "yes" state and the print options, and does nothing when no callback was supplied. Load checks
' "No" when neither button is checked, so BadDataOn only fails if both are later cleared.
Imports InovarMais.Core.Web.Style
Imports InovarServices.Extensions


Public Class PreImpressao_SimNao
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    ''' <summary>
    ''' Set only by OpcionalMethod. Print passes rbtnSim.Checked and the DTO to it.
    ''' </summary>
    Private _confirmAction As Action(Of Boolean, PrePrintDTO)

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim list As List(Of String) = New List(Of String)

        If (Not Me.rbtnNao.Checked AndAlso Not Me.rbtnSim.Checked) Then
            list.Add(String.Format("Tem que selecionar uma opção para '{0}'.", Me.gbTitulo.Text))

        End If

        Return list
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        If (Not Me._confirmAction Is Nothing) Then
            Me._confirmAction.Invoke(rbtnSim.Checked, opcoes)
        End If
    End Sub

    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles Me.Load
        If (Not Me.rbtnSim.Checked AndAlso Not Me.rbtnNao.Checked) Then
            Me.rbtnNao.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Se eu quiser que seja diferente entre sim/não para no texto e valor a passar
    ''' </summary>
    ''' <param name="param">param(0) é o texto que quero passar para o grupBox e param(1) é o que escolher</param>
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        If (InovarServices.Extensions.HasItems(param)) Then
            Me.gbTitulo.Text = CStr(param(0))
            ' The runtime type must be exactly Action(Of Boolean, PrePrintDTO). Any other object
            ' in param(1) leaves the callback unset.
            If (param.Length > 1 AndAlso param(1).GetType Is GetType(Action(Of Boolean, PrePrintDTO))) Then
                Me._confirmAction = CType(param(1), System.Action(Of Boolean, PrePrintDTO))
            End If
            ' Only a boxed Boolean sets the answer. For example, {"Título", action} has length 2,
            ' so "No" is checked.
            If (param.Length > 2 AndAlso param(2).GetType Is GetType(Boolean)) Then
                Me.rbtnSim.Checked = CType(param(2), Boolean)
            Else
                Me.rbtnNao.Checked = True
            End If
        End If
    End Sub
End Class
