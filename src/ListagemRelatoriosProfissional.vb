' A report list window for one print bar: it merges the reports given in Lista with the school's
' saved settings, lets any user print one by double-click, and lets administrators edit each
' report's certification and visibility and save them. PopulateForm must run after Lista and
' nomeBarraImpressao are set. It fills the grid and tags each row with a DTORelatorio that Imprime
' and btGravar_Click later read back. Cell edits count as pending changes only once loading has
' finished, and that pending state decides whether printing or closing first asks to discard
' changes.
Option Strict Off
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Public Class ListagemRelatoriosProfissional
    Inherits InovarMais.Core.Web.FormBase

#Region " atributos "
    Dim sEscola As New EscolaService
    Dim dirtyWarning As New WarningOnDirty
    ''' <summary>
    ''' Set by CellValueChanged, but only after FlagListaCarregada is true; cleared by Fechar.
    ''' </summary>
    Dim FlagCaraterizacaoAlterada As Boolean
    Dim FlagListaCarregada As Boolean
    ''' <summary>
    ''' Copied from the session user in PopulateForm; when false, double-clicking a row marked as
    ''' having sensitive data does nothing.
    ''' </summary>
    Dim _podeAcederDadosSensiveis As Boolean
#End Region


#Region " Propriedades "


    ''' <summary>
    ''' Must be assigned before PopulateForm; Imprime finds the chosen report here by NomeOriginal.
    ''' </summary>
    Private _Lista As List(Of RelatorioProfissional)
    <ComponentModel.Browsable(False)>
    Public Property Lista() As List(Of RelatorioProfissional)
        Get
            Return _Lista
        End Get
        Set(ByVal value As List(Of RelatorioProfissional))
            _Lista = value
        End Set
    End Property

    ''' <summary>
    ''' Used both to query the saved settings and as the print bar name on every DTORelatorio built
    ''' for a row.
    ''' </summary>
    Private _nomeBarraImpressao As String
    <ComponentModel.Browsable(False)>
    Public Property nomeBarraImpressao As String
        Get
            Return _nomeBarraImpressao
        End Get
        Set(value As String)
            _nomeBarraImpressao = value
        End Set
    End Property
#End Region


#Region "Eventos"

    Private Sub ListagemRelatorios_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '//inicia o registo das alterações que sinalizam o botão de processamento
        dirtyWarning.SetWarningControl(Me.btGravar, True)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
    End Sub


    ' Popular o form
    Public Sub PopulateForm()


        dirtyWarning.SetWarningsToEnableTo(False)

        dirtyWarning.SetOriginalWarningControlTemplate()

        Me.Cursor = Cursors.WaitCursor

        Dim sh As SessionHelper = SessionHelper.GetFromSession()
        Dim user As SessionHelperUser = SessionHelper.GetFromSession().User
        _podeAcederDadosSensiveis = user.Pode_AcederDadosSensiveis
        Dim ListaExistente = sEscola.DaListaRelatoriosConfigurados(ApplicationHelper.GetFromApplication().Escola.ID, nomeBarraImpressao)


        For Each Relatorio In Lista

            ' Defaults for a report with no saved setting: key 0, shown, empty certification. Such
            ' a report is therefore visible to every user.
            Dim bt As New DTORelatorio(0, Relatorio.NomeOriginal, nomeBarraImpressao, True, "")

            Dim nomeRelatorio = Relatorio.NomeOriginal
            Dim ItemExistente = ListaExistente.FirstOrDefault(Function(x) x._NomeRelatorio = nomeRelatorio And x._NomeBarraImpressao = nomeBarraImpressao)
            Dim Certificacao = Relatorio.Codigo
            If Not IsNothing(ItemExistente) Then
                bt._PKConfiguracaoRelatorio = ItemExistente._PKConfiguracaoRelatorio
                bt._NomeRelatorio = Relatorio.NomeOriginal
                ' Certification starts as the report's Codigo and is replaced by the saved value
                ' when one exists.
                Certificacao = ItemExistente._Certificacao
                bt._MostrarRelatorio = ItemExistente._MostrarRelatorio
            End If

            ' Administrators see every report, hidden ones included; other users see only rows
            ' whose saved setting shows them.
            If (sh.User.E_Administrador = True) Or bt._MostrarRelatorio = True Then
                ' The certification cell is left blank when it equals the report name. For
                ' example, a report "Pauta" with certification "Pauta" shows an empty cell.
                DGListagemRelatorios.Rows.Add(New Object() {nomeRelatorio, Relatorio.Descricao, If(StrComp(Certificacao, nomeRelatorio) = 0, "", Certificacao), Relatorio._DadosSensiveis, bt._MostrarRelatorio, ""})
                ' The tag carries the setting's key and name, which the save and print paths need
                ' because the grid cells hold only display values.
                DGListagemRelatorios.LastRow.Tag = bt
            End If

        Next Relatorio

        DGListagemRelatorios.RowsDefaultCellStyle.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        DGListagemRelatorios.AutoResizeRows()
        ' Only administrators can save, edit certifications or see the visibility column.
        If sh.User.E_Administrador = True Then
            btGravar.Visible = True
            DGListagemRelatorios.Columns(dgtCertificacao.Index).ReadOnly = False
            DGListagemRelatorios.Columns(dgtMostrarRelatorio.Index).Visible = True

        Else
            btGravar.Visible = False
            DGListagemRelatorios.Columns(dgtCertificacao.Index).ReadOnly = True
            DGListagemRelatorios.Columns(dgtMostrarRelatorio.Index).Visible = False
        End If

        Me.Cursor = Cursors.Default

        dirtyWarning.SetWarningsToEnableTo(True)

        FlagListaCarregada = True

    End Sub

    Private Sub DGListagemRelatorios_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DGListagemRelatorios.CellValueChanged
        If FlagListaCarregada = True Then
            FlagCaraterizacaoAlterada = True
        End If
    End Sub

    Private Sub DGListagemRelatorios_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGListagemRelatorios.CellDoubleClick


        ' Reacts only to real rows (header clicks give a negative index) and to the name and
        ' description columns.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex <= 1 Then

            'vai ler a linha completa
            Dim bt = DirectCast(DGListagemRelatorios.Rows(e.RowIndex).Tag, DTORelatorio)

            've se é possível continuar
            If CBool(DGListagemRelatorios.Rows(e.RowIndex).Cells(dgtChkDadosPessoais.Name).Value) AndAlso _podeAcederDadosSensiveis = False Then
                Exit Sub
            End If

            'já sei que posso continuar
            Dim user As SessionHelperUser = SessionHelper.GetFromSession().User

            ' Non-administrators cannot edit, so there is nothing pending to confirm.
            If user.E_Administrador = False Then
                Imprime()
                Exit Sub
            End If
            If VerificaClassificacaoPendente() Then
                ' Imprime runs only if the user answers yes.
                MyMsg.YN("Existem modificações pendentes." & vbCrLf & " Deseja continuar com a impressão e perder as modificações?", AddressOf Imprime, Nothing)
            Else
                Imprime()
            End If

        End If
    End Sub

    Private Sub Imprime()
        ' Works from the grid's current row because, as a dialog callback, it receives no row
        ' index.
        Dim row = DGListagemRelatorios.Rows(DGListagemRelatorios.CurrentRow.Index)

        Dim bt = DirectCast(row.Tag, DTORelatorio)

        Dim relatorioEscolhido = Lista.FirstOrDefault(Function(x) x.NomeOriginal = bt._NomeRelatorio)

        ' A tag name with no match in Lista ends with a warning and the window stays open.
        If relatorioEscolhido Is Nothing Then
            MyMsg.W("Não foi possivel gerar o relatório", "Erro")
            Return
        End If

        ' The window is closed and disposed before the report's printer is started.
        Me.Close()

        Me.Dispose()

        relatorioEscolhido.Printer.Print(True)

    End Sub

    Private Sub btGravar_Click(sender As Object, e As EventArgs) Handles btGravar.Click

        '//proteção para só continuar com utilizadores autorizados.
        Dim user As SessionHelperUser = SessionHelper.GetFromSession().User

        If user.E_Administrador = False Then

            Exit Sub
        End If

        ' An empty grid leaves nothing to save.
        If DGListagemRelatorios.Rows.Count = 0 Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        DGListagemRelatorios.Update()

        Dim listaNova As New List(Of DTORelatorio)

        For Each row As DataGridViewRow In DGListagemRelatorios.Rows

            'vai ler a linha completa
            Dim bt = DirectCast(row.Tag, DTORelatorio)

            ' Every row is collected and saved, changed or not, with the edited visibility and
            ' certification copied into its tag.
            Dim novo As Boolean = CBool((row.Cells(dgtMostrarRelatorio.Index).Value))
            bt._MostrarRelatorio = novo

            Dim Certificacao As String = Utils.CString(row.Cells(dgtCertificacao.Index).Value)
            ' An empty certification is stored as the report name, the reverse of the blanking in
            ' PopulateForm. So a blank cell for "Pauta" is saved as "Pauta".
            bt._Certificacao = If(Certificacao = "", bt._NomeRelatorio, Certificacao)

            listaNova.Add(bt)

        Next

        ' The user's IP from the application config is passed along with the list.
        sEscola.GravaListaRelatoriosConfigurados(ApplicationHelper.GetFromApplication().Escola.ID, listaNova, ApplicationHelper.GetFromApplication.Config_profissional.LogUtilizadorIP)

        Me.Cursor = Cursors.Default
        ' The reminder appears only if some cell changed after loading.
        If FlagCaraterizacaoAlterada = True Then
            MyMsg.W("Para que as alterações efetuadas produzam efeito, a janela com a listagem de relatórios deve ser fechada e forçar-se um refrescamento, mudando de menu e regressando ao atual.")
        End If

        Me.Dispose()

        Me.Close()

    End Sub

    ' Handles de menu e botão de fecho

    Private Sub BtFechar_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If VerificaClassificacaoPendente() = True Then
            MyMsg.YN("Existem modificações pendentes." & vbCrLf & " Deseja fechar a janela e perder as modificações?", AddressOf Fechar, Nothing)
            Exit Sub
        End If
        Fechar()
    End Sub


#End Region


#Region "rotinas privadas "

    Private Function VerificaClassificacaoPendente() As Boolean

        ' Without any edit since loading, nothing is pending and the grid is not scanned.
        If FlagCaraterizacaoAlterada = False Then Return False

        Dim Certificacao As String
        Dim Novo As String

        For Each row As DataGridViewRow In DGListagemRelatorios.Rows

            ' Returns true at the first row whose name cell text differs from its certification
            ' cell; rows whose name value is empty are skipped.
            Certificacao = Utils.CString(row.Cells(DGTNomeRelatorio.Index).EditedFormattedValue)
            Novo = Utils.CString(row.Cells(dgtCertificacao.Index).Value)


            If Not Certificacao = Novo Then
                If row.Cells(DGTNomeRelatorio.Index).Value.ToString.Length = 0 Then Continue For
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' The flags are reset after closing, so a reused instance starts as not loaded and unchanged.
    ''' </summary>
    Private Sub Fechar()

        Me.Dispose()
        Me.Close()

        FlagCaraterizacaoAlterada = False
        FlagListaCarregada = False

    End Sub

#End Region

End Class
