' Offers a checklist of teaching levels and writes the ticked ones into the print options. The
' levels shown come from a per-user session value that callers set through the shared methods
' before the panel loads. Load then builds a key and description table from that value and binds
' the list to it. Validation always passes, so ticking nothing yields an empty array.
Imports Gizmox.WebGUI.Forms
Imports System.Linq
Imports InovarMais.Core.Extensions
Imports InovarServices.EnsinoBasico


Public Class PreImpressao_NivelEnsino
    Implements ImPrePrintable
    ''' <summary>
    ''' Kept in the user's session, so the chosen set applies to every instance that the same user
    ''' loads until it is set again.
    ''' </summary>
    Private Shared Property Levels As NivelEnsino()
        Get
            ' Needs a live HTTP context, and returns Nothing until one of the setters has run in
            ' this session.
            Return System.Web.HttpContext.Current.Session("PreImpressao_NivelEnsino_Levels")
        End Get
        Set(value As NivelEnsino())
            System.Web.HttpContext.Current.Session("PreImpressao_NivelEnsino_Levels") = value
        End Set
    End Property

    Private Sub PreImpressao_NivelEnsino_Load(sender As Object, e As EventArgs) Handles Me.Load
        FillLevels()
    End Sub

    Public Shared Sub SetAllLevelsAvailable()
        Levels = CType([Enum].GetValues(GetType(NivelEnsino)), NivelEnsino())
    End Sub

    Public Shared Sub SetAvailableLevels(level() As NivelEnsino)
        Levels = level
    End Sub

    Public Shared Sub CleanAvailableLevels()
        ' Passing the property ByRef makes VB write the resized empty array back through the
        ' setter, and FillLevels then treats that empty array as all levels.
        Array.Resize(Levels, 0)
    End Sub


    Private Sub FillLevels()
        If Levels Is Nothing OrElse Levels.Length = 0 Then
            SetAllLevelsAvailable()
        End If

        Dim dt As New DataTable
        dt.SetStructure()

        For Each level As NivelEnsino In Levels
            dt.Rows.Add(level, level.GetDescription)
        Next

        dt.AcceptChanges()
        chklstNiveis.SetDataSource(dt, "Key", "Value")
        chklstNiveis.ForceApplyCustomTemplate(False)
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String) 'Does not validate anything
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim badius As New List(Of NivelEnsino)

        For Each item As DataRowView In chklstNiveis.CheckedItems
            ' The key column holds the enum value that FillLevels added for the row.
            Dim value As NivelEnsino = CType(item.Item("key"), NivelEnsino)
            badius.Add(value)
        Next

        opcoes.NiveisEnsino = badius.ToArray()
    End Sub
    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub

End Class
