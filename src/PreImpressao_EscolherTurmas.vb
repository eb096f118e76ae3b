' Lets the user pick classes for printing through an embedded selection control and hands the
' chosen classes to the print options. It never reports bad data. OpcionalMethod decides how the
' control is filled based on the type of its first argument.
Imports InovarServices.DALDTOs


Public Class PreImpressao_EscolherTurmas
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.TurmasEscolhidas = ctrSeleccionarTurmas.DaTurmasSeleccionadas()
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        If param.HasItems Then
            ' A class list fills the control with exactly those classes. A Boolean picks
            ' PopulateFormComEFA when True and plain PopulateForm when False.
            If TypeOf param(0) Is IEnumerable(Of DTOTurmas) Then
                ctrSeleccionarTurmas.PopulateForm(CType(param(0), IEnumerable(Of DTOTurmas)))
            ElseIf param(0).GetType Is GetType(Boolean) Then
                If CBool(param(0)) Then
                    ctrSeleccionarTurmas.PopulateFormComEFA()
                Else
                    ctrSeleccionarTurmas.PopulateForm()
                End If
            ElseIf param(0).GetType Is GetType(SeleccionarTurmas.Config) Then
                ctrSeleccionarTurmas.PopulateForm(CType(param(0), SeleccionarTurmas.Config))
            End If
        Else
            ' With no arguments, the default fill is used.
            ctrSeleccionarTurmas.PopulateForm()
        End If
    End Sub
End Class
