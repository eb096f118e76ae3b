' Produces report P044 as a single PDF covering the subjects picked in a subject dialog. The
' dialog hands a list of subject ids to VerificaImpressaoMapa044. That method cuts the list into
' groups of eleven, renders each group through ImprimeMapa044 into its own PDF stream, merges the
' streams into one file, and downloads or publishes it. Eleven matches the Disc1 to Disc11 formula
' fields that ImprimeMapa044 fills with subject abbreviations. The merged bytes stay in _pdf for
' the PDF property.
Imports InovarProfissionalDAL

Imports InovarDal

Imports Gizmox.WebGUI.Forms
Imports InovarDalEnsinoSecundario
Imports InovarProfissionalDAL.DAL
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core

Public Class P044
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Sets the flag for this run only and restores the default afterwards, so a later click
    ''' downloads again.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                'em principio não precisamos de dados nenhuns que já vêm da janela por defeito
                result(CType(item, ReportDataNeeded)) = False
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoRecorrente}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService

    ''' <summary>
    ''' AddressOf Print binds the parameterless overload, so a button click uses the current _send,
    ''' normally True.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P044"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P044")
        Me.ButtonToolTip = "Mapa estatístico de faltas por ano letivo/disciplina"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        ' PopulateForm fills the dialog before it is shown, and the chosen ids come back through
        ' PodeImprimir.
        Dim J As New JEscolherDisciplinaProfissional
        J.PopulateForm()
        J.PodeImprimir = AddressOf VerificaImpressaoMapa044
        J.ShowDialog()
    End Sub

    ''' <summary>
    ''' Consumes LD, because each pass removes the ids it used, so the caller's list is empty
    ''' afterwards.
    ''' </summary>
    Private Sub VerificaImpressaoMapa044(ByVal LD As List(Of Integer))
        Dim ListaPdf As New List(Of System.IO.Stream)
        ' The limit LD.Count / 11 is a Double that is rounded to an Integer. For 23 ids it is
        ' 2.09, giving three passes: ids 0–10, then 11–21, then 22 plus ten zeros. For 11 ids it
        ' is 1, giving two passes, and the second holds only zeros.
        For x As Integer = 0 To LD.Count / 11
            Dim LD1 As New List(Of Integer)
            ' Each group always has eleven entries. Reading past the end of LD throws, and the
            ' Catch fills that slot with 0, which prints as a blank column.
            For y = 0 To 10
                Try
                    LD1.Add(LD.Item(y))
                Catch ex As Exception
                    LD1.Add(0)
                End Try
            Next
            ' Drops the ids just copied. The empty Catch covers the last pass, when fewer than
            ' eleven remain.
            For a = 0 To 10
                Try
                    LD.RemoveAt(0)
                Catch ex As Exception
                End Try
            Next
            Dim txt As System.IO.Stream = ImprimeMapa044(LD1)
            ' Nothing means the query found no rows for this group, so the group adds nothing to
            ' the merge.
            If Not IsNothing(txt) Then
                ListaPdf.Add(txt)
            End If
        Next
        ' The warning appears only when every group came back empty.
        If ListaPdf.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If
        ' The merged bytes are kept in _pdf, where PDF can return them.
        _pdf = Utils.JuntarVariosPDFsNumSo(Me, ListaPdf, False)
        If _send Then MyBase.SendFile(_pdf, "Mapa_Estatistico_Faltas_Ano_Lectivo_Disciplina.pdf", [Shared].DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Estatistico_Faltas_Ano_Lectivo_Disciplina", ".pdf", [Shared].DownloadContentType.Pdf))
    End Sub

    ''' <summary>
    ''' Renders one group of subject ids and returns its PDF stream, or Nothing when the query has
    ''' no rows.
    ''' </summary>
    Private Function ImprimeMapa044(ByVal ListaDisciplinas As List(Of Integer)) As System.IO.Stream

        Dim rvarBytes As System.IO.Stream = Nothing
        Dim dt As New DataTable
        Dim SessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Me.Cursor = Cursors.WaitCursor

        dt = ServicoImpressoes.ImprimirMapa044(SessionHelper.AnoLectivoProfissional.AnoLectivoInteiro,
                                                  ApplicationHelper.Escola.ID,
                                                  ListaDisciplinas, ApplicationHelper.Config_profissional.AnoCurricular123)

        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            Return rvarBytes
        End If

        Using crpt As New P44_Mapa_Estatistico_Faltas_Ano_Lectivo_Disciplina

            crpt.Database.Tables(0).SetDataSource(dt)
            crpt.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            crpt.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)

            crpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(ApplicationHelper.Escola_Profissional.NomeImpressao) & "'"
            crpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.AnoLectivoProfissional.AnoLectivoTexto & "'"

            ' The nth id fills field Disc(n+1) with its abbreviation, and an id of 0 leaves that
            ' field as an empty string. VerificaImpressaoMapa044 always passes eleven ids, so
            ' Disc1 to Disc11 are all set.
            For Index As Integer = 0 To ListaDisciplinas.Count - 1
                Dim Disc As String = ""
                If ListaDisciplinas.Item(Index) <> 0 Then
                    Dim d As New DAL.Disciplina(ListaDisciplinas.Item(Index))
                    Disc = d.Sigla
                End If
                crpt.DataDefinition.FormulaFields("Disc" & Index + 1).Text = "'" & Disc & "'"
            Next

            crpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P044'"
            crpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios) & "'"
            crpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(ApplicationHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            crpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.Config_profissional.MostraLicencaNosRelatorios


            ' The stream is taken before Using disposes the report, and the caller merges it.
            rvarBytes = crpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
        End Using
        Me.Cursor = Cursors.Default
        Return rvarBytes

    End Function

End Class
