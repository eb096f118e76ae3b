' Lists reports in a grid so the user can double-click one to print it, and lets administrators
' edit each report's certification text and visibility and save them. PopulateForm must run first:
' it fills the grid and then reads the session user's permission flags, which the double-click
' handler checks. Cell edits made after loading set a changed flag. Both the print confirmation
' and the post-save message read that flag. Saving first checks certification lengths, then sends
' visibility and certification changes to the service, publishes a message and closes the window.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions.UI

Public Class JListagemRelatorios
    Inherits FormBase

#Region "Declarations"
    ''' <summary>
    ''' Disabled while the grid is filled and re-enabled afterwards, so loading rows is not taken as
    ''' a user edit.
    ''' </summary>
    Private dirtyWarning As New WarningOnDirty
    ''' <summary>
    ''' Set only by edits after loading, read before printing and after saving, and cleared when the
    ''' window closes.
    ''' </summary>
    Private FlagCaraterizacaoAlterada As Boolean
    ''' <summary>
    ''' Stays False while CarregaRelatoriosRegular adds rows, so those additions do not set
    ''' FlagCaraterizacaoAlterada.
    ''' </summary>
    Private FlagListaCarregada As Boolean
    Private _isAdmin As Boolean
    Private _podeAcederDadosSensiveis As Boolean
#End Region

#Region "Manipulação da Grid de Impressão"
    ''' <summary>
    ''' The grid is filled before the permission fields are set, and the double-click handler
    ''' depends on those fields.
    ''' </summary>
    Public Sub PopulateForm(ByVal lista As List(Of Relatorio))
        CarregaRelatoriosRegular(lista)
        Dim user As SessionHelperUser = SessionHelper.GetFromSession.User
        _isAdmin = user.E_Administrador()
        _podeAcederDadosSensiveis = user.Pode_AcederDadosSensiveis

    End Sub

    Private Sub DGListagemRelatorios_CellDoubleClick(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles DGListagemRelatorios.CellDoubleClick
        If DGListagemRelatorios.SkipCellClick(e) Then Return
        ' Each row's Tag holds the Relatorio added at load. A sensitive report is silently ignored
        ' for a user without sensitive-data permission.
        If CType(DGListagemRelatorios.Rows(e.RowIndex).Tag, Relatorio).DadosSensiveis = True Then
            If Not _podeAcederDadosSensiveis Then
                Exit Sub
            End If
        End If

        ' Only administrators can edit, so only they are asked about pending changes. Answering
        ' yes runs ImprimeRelatorio, and no does nothing.
        If Not _isAdmin Then
            ImprimeRelatorio()
        Else
            If VerificaClassificacaoPendente() = True Then
                MyMsg.YN("Existem modificações pendentes." & vbCrLf & " Deseja continuar com a impressão e perder as modificações?",
                         AddressOf ImprimeRelatorio, Nothing)
            Else
                ImprimeRelatorio()
            End If
        End If
    End Sub

#End Region

#Region "GUARDAR"
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        GuardaMudancasRelatoriosRegular()
    End Sub

    Private Sub FechaJanela()
        Me.Close()
        Me.Dispose()
        FlagCaraterizacaoAlterada = False
        FlagListaCarregada = False
    End Sub
#End Region


#Region "Load e Formatação"

    Private Sub JListagemRelatorios_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub JListagemRelatorios_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        dirtyWarning.SetWarningControl(btnSave, True)
        dirtyWarning.SetControlsToHandlerWhenDirty(New Control() {Me})
    End Sub

    Private Sub DGListagemRelatorios_CellValueChanged(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles DGListagemRelatorios.CellValueChanged
        If FlagListaCarregada Then
            FlagCaraterizacaoAlterada = True
        End If
    End Sub

#End Region


#Region "Funções Locais"
    Private Function VerificaClassificacaoPendente() As Boolean
        ' Without edits since loading there is nothing pending. Otherwise a row counts as pending
        ' when its edited certification differs from its code and the code is not empty: with code
        ' "ABC", a certification of "X" is pending.
        If FlagCaraterizacaoAlterada = False Then Return False
        For Each DGR As DataGridViewRow In DGListagemRelatorios.Rows
            If DGR.Cells(dgtCertificacao.Index).EditedFormattedValue <> DGR.Cells(dgtCodigo.Index).Value And DGR.Cells(dgtCodigo.Index).Value.ToString.Length <> 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub ImprimeRelatorio()
        ' The report is read from the current row before the form closes and is disposed.
        Dim Relatorio As Relatorio = CType(Me.DGListagemRelatorios.CurrentRow.Tag, Relatorio)
        Me.Close()
        Me.Dispose()
        Relatorio.Printer.Print(True)
    End Sub

    Private Sub CarregaRelatoriosRegular(ByVal lista As List(Of Relatorio))
        ' The certification shown in the third column is fetched per report by its FullName.
        Dim serv As New InovarServices.EnsinoBasico.BotaoImpressaoService
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()
        DGListagemRelatorios.Clear()
        For Each rel As Relatorio In lista
            Dim certified As String = serv.Get_ButtonCertified(rel.FullName)
            ' Values go in grid column order: code, name, certification, sensitive, visible.
            DGListagemRelatorios.Rows.Add(New Object() {rel.Codigo, rel.Nome, certified, rel.DadosSensiveis, rel.Visivel})
            DGListagemRelatorios.LastRow.Tag = rel
        Next
        ' For non-administrators, the visibility column's width is added to the report column and
        ' the column is hidden. Certification becomes read-only and save is hidden, so the grid is
        ' view-and-print only.
        If Not SessionHelper.GetFromSession.User.E_Administrador Then
            dgtRelatorio.Width += dgtchkVisivel.Width
            dgtchkVisivel.Visible = False
            dgtCertificacao.ReadOnly = True
            btnSave.Visible = False
        End If
        Me.DGListagemRelatorios.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        Me.DGListagemRelatorios.AutoResizeRows()
        dirtyWarning.SetWarningsToEnableTo(True)
        FlagListaCarregada = True
    End Sub

    Private Sub GuardaMudancasRelatoriosRegular()
        Dim listaveis As New List(Of InovarServices.DALDTOs.DTOBotaImpressaoVisibilidade)
        Dim dicCerBtn As New Dictionary(Of String, String)
        Dim ErrorMsg As String = Nothing
        For Each DGR As DataGridViewRow In Me.DGListagemRelatorios.Rows
            Dim MenuItem As Relatorio = CType(DGR.Tag, Relatorio)

            ' Any certification over 8 characters, for example 9, is added to one shared warning.
            ' When a warning exists nothing is saved.
            If IsNothing(DGR.Cells(dgtCertificacao.Index).Value) = False AndAlso DGR.Cells(dgtCertificacao.Index).Value.ToString.Length > 8 Then
                If IsNothing(ErrorMsg) Then
                    ErrorMsg = "A certificação não deve conter mais de 8 carateres." & vbNewLine & "As seguintes palavras contém mais de 8 carateres:" & vbNewLine
                End If
                ErrorMsg &= DGR.Cells(dgtCertificacao.Index).Value & vbNewLine
            Else
                ' Visibility is written back to the Relatorio in the row Tag as well as added to
                ' the DTO list.
                MenuItem.Visivel = DGR.Cells(dgtchkVisivel.Index).Value
                listaveis.Add(New InovarServices.DALDTOs.DTOBotaImpressaoVisibilidade(MenuItem.Visivel, MenuItem.Cod_Menu, MenuItem.FullName))
                ' The length converts to Boolean, with nonzero as True, so only non-empty
                ' certifications are stored, keyed by FullName.
                If IsNothing(DGR.Cells(dgtCertificacao.Index).Value) = False AndAlso DGR.Cells(dgtCertificacao.Index).Value.ToString.Length Then
                    dicCerBtn.Item(MenuItem.FullName) = DGR.Cells(dgtCertificacao.Index).Value
                End If
            End If
        Next
        If IsNothing(ErrorMsg) = False Then
            MyMsg.W(ErrorMsg, "Aviso")
        Else
            Dim service As New InovarServices.EnsinoBasico.BotaoImpressaoService
            Dim user As String = SessionHelper.GetFromSession.User.Nome
            service.Save_ButtonsVisibility(listaveis, user, Me.GetCallerIP)
            service.Save_ButtonCertifiedDescription(dicCerBtn, user, Me.GetCallerIP)

            ' Published only after both saves, carrying this session's id.
            Bus.Publish(Of Msg.ReportButtonsVisibilityStateChanged)(New Msg.ReportButtonsVisibilityStateChanged(MyBase.SessionId))
            ' After certification edits, the user is told to refresh by changing menu, and the
            ' window closes once the message is acknowledged.
            If FlagCaraterizacaoAlterada Then
                MyMsg.W("Para que as alterações efetuadas produzam efeito, a janela com a listagem de relatórios deve ser fechada e forçar-se um refrescamento, mudando de menu e regressando ao atual.", AddressOf FechaJanela)
            Else
                FechaJanela()
            End If
        End If

    End Sub

#End Region

End Class
