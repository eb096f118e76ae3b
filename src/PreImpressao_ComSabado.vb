Imports InovarMais.Core
Imports InovarMais.Core.Web

''' <summary>
''' Possibilita escolher com ou sem sábado
''' </summary>
Public Class PreImpressao_ComSabado
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub



    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComSabado = rbtSim.Checked
    End Sub

    ''' <summary>
    ''' Never reports errors; any state is accepted.
    ''' </summary>
    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Runs on Load, after the constructor, so Print called before Load reads the designer default
    ''' Sim.
    ''' </summary>
    Private Sub PreImpressao_ComSabado_Load(sender As Object, e As EventArgs) Handles Me.Load
        rbtNao.Checked = True
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
