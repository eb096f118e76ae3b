' Shows the teaching levels in a checkbox grid for the user to pick before printing. An extra
' "compacto" row sits above the level rows. The level list comes from a session-held array that
' the shared setters fill before the panel loads. BadDataOn requires at least one checked row.
' Print turns the checked rows into the options' level array, and the compact row also sets the
' EB012_1CicloSeparado flag. The grid handlers stop the compact row and the row under it from
' being checked together.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions

Public Class PreImpressao_NivelEnsinoEB012
    Implements ImPrePrintable

    ''' <summary>
    ''' Kept in the user's session, so a list set here applies to each panel that the same user
    ''' loads afterwards until it is replaced or cleared.
    ''' </summary>
    Private Shared Property Levels As InovarServices.EnsinoBasico.NivelEnsino()
        Get
            Return System.Web.HttpContext.Current.Session("PreImpressao_NivelEnsinoEB012_Levels")
        End Get
        Set(value As InovarServices.EnsinoBasico.NivelEnsino())
            System.Web.HttpContext.Current.Session("PreImpressao_NivelEnsinoEB012_Levels") = value
        End Set
    End Property
    ''' <summary>
    ''' Tag of the compact row; Print tells it apart from the level rows by comparing CInt(row.Tag)
    ''' with this value.
    ''' </summary>
    Private Const ID_1CicloCompacto As Integer = -999999

    Private Sub PreImpressao_NivelEnsino_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FillLevels()
    End Sub
    Public Shared Sub SetAllLevelsAvailable()
        Levels = [Enum].GetValues(GetType(InovarServices.EnsinoBasico.NivelEnsino))
    End Sub
    Public Shared Sub SetAvailableLevels(level() As InovarServices.EnsinoBasico.NivelEnsino)
        Levels = level
    End Sub
    Public Shared Sub CleanAvailableLevels()
        ' Levels is a property passed ByRef, so VB writes the resized empty array back to the
        ' session; FillLevels then treats it like Nothing and shows every level.
        Array.Resize(Levels, 0)
    End Sub

    Private Sub FillLevels()
        ' A missing or empty list falls back to all enum values, so clearing the levels means
        ' showing all of them.
        If Levels Is Nothing OrElse Levels.Length = 0 Then SetAllLevelsAvailable()
        Dim sel As Boolean = False

        ' The compact row is always added first, so it is always row 0, which the click and
        ' check-all handlers rely on.
        Dim ind As Integer = dg.Rows.Add(False, InovarServices.EnsinoBasico.NivelEnsino.Elementar.GetDescription() + " (compacto)")
        dg.Rows(ind).Tag = ID_1CicloCompacto

        For Each level As InovarServices.EnsinoBasico.NivelEnsino In Levels
            Dim description As String = level.GetDescription()
            ' The plain Elementar row gets its own suffix so it reads differently from the compact
            ' row, though both give Elementar in Print.
            If level = InovarServices.EnsinoBasico.NivelEnsino.Elementar Then
                description &= " (com disciplinas)"
            End If

            ' sel is never set to True, so every row starts unchecked.
            ind = dg.Rows.Add(sel, description)
            dg.Rows(ind).Tag = level
        Next
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim retorno As New List(Of String)

        If Not AnySelected() Then retorno.Add("Não selecionou qualquer nível de ensino.")

        Return retorno

    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim niveis As New List(Of InovarServices.EnsinoBasico.NivelEnsino)

        ' Reset first so the flag ends up True only when the compact row is checked in this pass.
        opcoes.EB012_1CicloSeparado = False

        For Each row As DataGridViewRow In dg.Rows
            If row.Cells(colSelect.Index).Value Then
                ' Example: with the compact row and the Elementar row both checked, the flag
                ' becomes True and Elementar is added once, because the Contains checks stop a
                ' duplicate.
                If CInt(row.Tag) = ID_1CicloCompacto Then
                    opcoes.EB012_1CicloSeparado = True

                    If Not niveis.Contains(InovarServices.EnsinoBasico.NivelEnsino.Elementar) Then _
                        niveis.Add(InovarServices.EnsinoBasico.NivelEnsino.Elementar)
                Else
                    Dim nivel As InovarServices.EnsinoBasico.NivelEnsino = row.Tag
                    If Not niveis.Contains(nivel) Then niveis.Add(nivel)
                End If
            End If
        Next

        ' The array keeps the grid's row order, without duplicates.
        opcoes.NiveisEnsino = niveis.ToArray
    End Sub

    Private Function AnySelected() As Boolean
        For Each row As DataGridViewRow In dg.Rows
            If row.Cells(colSelect.Index).Value Then Return True
        Next

        Return False
    End Function

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub

#Region "Handlers"
    Private Sub dg_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dg.CellClick
        If dg.SkipCellClick(e) Then Exit Sub

        ' Only rows 0 and 1 of the check column are handled: the compact row and the first entry
        ' of Levels.
        If e.RowIndex > 1 OrElse e.ColumnIndex <> colSelect.Index Then Exit Sub

        ' Checking one of those two rows unchecks the other; e.g. checking row 0 clears row 1.
        If dg.Item(e.ColumnIndex, e.RowIndex).Value Then
            Dim rowinv As Integer = If(e.RowIndex = 0, 1, 0)

            dg.Item(e.ColumnIndex, rowinv).Value = False
        End If
    End Sub

    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
        dg.CheckUncheckAll(colSelect, chkAll.Checked, True)

        ' After check-all, the compact row is cleared again, so select-all keeps only the separate
        ' level rows.
        If chkAll.Checked AndAlso dg.Rows.Count > 0 Then dg.Rows(0).Cells(0).Value = False
    End Sub
#End Region

End Class
