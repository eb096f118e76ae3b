' Builds the meeting-minutes report for the selected "other" minutes record. It then either sends
' the file to the user or publishes it on the bus for printing. The parameterless Print checks
' that a minutes id is selected in ReportingHelper and opens the JOpsAta options dialog. The
' dialog's SelecionouOpcoes callback runs Generate with the chosen options. Generate loads the
' minutes and their structure, fills DataTables for the agenda, the participants and the discussed
' text, sets formula fields on the Crystal report and its subreports, and exports to PDF or
' compressed Word. The _send flag, set by Print(send), and the _pdf buffer are the state shared
' between these calls.
Imports Relatorios.Alunos
Imports System.Collections.Generic
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.[Shared]
Imports InovarServices.CrystalReportsExtensions
Imports System.Linq

Imports InovarServices.GLOBAL_.Cache

Public Class EB213
    Inherits ButtonReport
    Implements IAmReportButton


    Sub New()
        MyBase.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB213")
        MyBase.ButtonToolTip = "Ata da reunião"
        ' The click handler binds to the parameterless Print, so a button click uses whatever
        ' _send was last set to, which is True until Print(send) changes it.
        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub


    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The result is the base of the file name passed to SendFile and the bus message, and
            ' it fills the footer's NomeMod formula.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, MyBase.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' True sends the file to the user; False publishes a print message instead. Nothing resets it,
    ''' so a value set by Print(send) also applies to later clicks.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the last export, either PDF bytes or compressed Word bytes; it stays Nothing until
    ''' Generate has exported once.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF

        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value maps to False, so this report asks for none of that
            ' data up front.
            Dim resp = New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                resp(CType(item, ReportDataNeeded)) = False
            Next
            Return resp
        End Get
    End Property

    Private Sub Print()

        ' An id of 0 means no minutes are selected; the warning is shown and the dialog never
        ' opens.
        If ReportingHelper.IDAtaOutras = 0 Then
            MyMsg.W("Não selecionou ata.")
            Return
        End If
        Dim ops = New JOpsAta()
        ops.Populate(Not ReportingHelper.AtaOutrasCanUseWord)
        ' Generate runs only when the dialog invokes this callback; the ten Action type arguments
        ' must stay in the same order as Generate's parameters.
        ops.SelecionouOpcoes = New Action(Of Boolean, Boolean, DownloadContentType, String, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)(AddressOf Generate)
        ops.ShowDialog()

    End Sub

    Private Sub Generate(folhaSeparada As Boolean, comrodape As Boolean, tipo As DownloadContentType, extensao As String, comAnexo As Boolean, comDataImpressao As Boolean, comParticipantes As Boolean, logosUsamConfigGeral As Boolean, comLogotipoFSE As Boolean, nomeReduzido As Boolean)

        ' The minutes id is read again here, at callback time, rather than captured when the
        ' dialog opened.
        Dim ata = InovarDal.DataAcessFactorys.AtasOutrasFactory.GetAtaById(ReportingHelper.IDAtaOutras)

        Dim estrutura = InovarDal.DataAcessFactorys.AtasOutrasFactory.GetById(ata.IdEstruturaAta)

        Dim appl = ApplicationHelper.GetFromApplication()
        Dim ses = SessionHelper.GetFromSession()

        Dim utilService As New InovarServices.GLOBAL_.UtilService()
        Dim profServ = New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout()

        Dim ordemDiaDt = New DataTable()

        ordemDiaDt.Columns.Add("NumeroPonto", GetType(String))
        ordemDiaDt.Columns.Add("DescricaoPonto", GetType(String))

        ordemDiaDt.AcceptChanges()

        ' Numbering starts at 1 and follows the order of OrdemDeTrabalhos; the integer is stored
        ' in a String column.
        Dim ord = 1
        For Each o In ata.OrdemDeTrabalhos
            ordemDiaDt.Rows.Add(ord, o)
            ord += 1
        Next

        ' Holds (role, name) rows for the participants subreport; it stays empty when
        ' comParticipantes is False, because participacoes then has no items.
        Dim cqcDt = New DataTable()
        cqcDt.Columns.Add("Disciplina", GetType(String))
        cqcDt.Columns.Add("Docente", GetType(String))
        cqcDt.AcceptChanges()

        Dim participacoes = New List(Of Tuple(Of String, String))()
        If comParticipantes Then

            Dim loIdUsers = InovarDal.DataAcessFactorys.AtasOutrasFactory.GetIdsUserParticipantesAta(ata.Id)
            ' The president is added to the participant ids, and Distinct drops the duplicate if
            ' the president is already listed. For example, ids {5, 7} plus president 5 give two
            ' "Membro" rows.
            loIdUsers.Add(ata.IdUtilizadorPresidente)
            For Each idUser In loIdUsers.Distinct
                participacoes.Add(New Tuple(Of String, String)("Membro", If(nomeReduzido, UserNameCache.GetUserShortName(idUser), UserNameCache.GetUserFullName(idUser))))
            Next
            ' Other elements use their service as the role instead of "Membro", and they are not
            ' deduplicated.
            For Each e In ata.OutrosElementos
                participacoes.Add(New Tuple(Of String, String)(e.Servico, e.Nome))
            Next
        End If
        ' Members and other elements are sorted together by name (Item2), so roles end up
        ' interleaved in the table.
        participacoes.OrderBy(Function(x) x.Item2).ForEach(Sub(f) cqcDt.Rows.Add(f.Item1, f.Item2))

        Dim anexos = ""

        ' anexos stays empty when there are no attachment ids or when comAnexo is False.
        If ata.IdsAnexos.Count > 0 Then

            If comAnexo Then
                ' Loads, through a SubSonic In query, the attachment records whose primary key is
                ' in ata.IdsAnexos.
                Dim lsFicheiros = (New InovarDal.DALIMAGENS.FicheirosEquipaPedagogicaActaCollection()).Where(InovarDal.DALIMAGENS.FicheirosEquipaPedagogicaActa.Columns.Pk_FicheirosEquipaPedagogicaActas, SubSonic.Comparison.In, ata.IdsAnexos).Load.ToList()

                lsFicheiros = lsFicheiros.OrderBy(Function(x) x.Numero).ToList()
                ' Gives one "Numero - Descricao" line per attachment, sorted by Numero and joined
                ' with CRLF.
                anexos = String.Join(vbCrLf, lsFicheiros.Select(Function(x) x.Numero & " - " & x.Descricao))


            End If


        End If
        Dim horaReuniao = InovarServices.EnsinoBasico.Impressao.Helper.GetHoraEMinutosPorExtenso(ata.Data.Hour, ata.Data.Minute)
        If ata.IdSala > 0 Then
            ' The room name is looked up by id, with an empty string as the fallback, so an
            ' unknown room adds no text.
            Dim nomeSala = InovarServices.GLOBAL_.SalasService.HashSalasSimples({ata.IdSala}).Try(ata.IdSala, "")
            If Not String.IsNullOrWhiteSpace(nomeSala) Then
                ' The comma is added only when the time text is non-empty. For example, "dez
                ' horas" becomes "dez horas, na sala X".
                horaReuniao += If(horaReuniao = "", "", ",") & " na sala " & nomeSala
            End If
        End If
        Dim titulo = "Ata da reunião de " & estrutura.Designacao
        ' The day and the year are written out in words by PorExtenso2 and lowercased; the month
        ' comes from DaNomeMes.
        Dim introduzcao = "Aos " & utilService.PorExtenso2(ata.Data.Day).ToLower & " dias do mês de " & utilService.DaNomeMes(ata.Data.Month, False) & " do ano de " & utilService.PorExtenso2(ata.Data.Year).ToLower & ", pelas " & horaReuniao & ", realizou-se a reunião de " & estrutura.Designacao
        ' The president and the secretary always get full names here, whatever nomeReduzido says.
        introduzcao += ", presidida por " & UserNameCache.GetUserFullName(ata.IdUtilizadorPresidente) & " e secretariada por " & UserNameCache.GetUserFullName(ata.IdUtilizadorSecretario) & ", com a seguinte ordem de trabalhos:"

        Dim ldt = i9.Services.Reports.Reports.EB111.TrataLogotipos(appl.Logo, logosUsamConfigGeral)

        ' The Using block disposes the report after the export and the explicit Close.
        Using rpt = New EB211_ActaDepartamento()

            rpt.Subreports("EB_Cabecalho_Oficial_1").Database.Tables(0).SetDataSource(ldt)
            rpt.Subreports("EB_Cabecalho_Oficial_1").DataDefinition.FormulaFields("NomeEscola").Text = appl.Escola.NomeImpressao.ToCrystal(True)
            rpt.DataDefinition.FormulaFields("AnoLectivo").Text = ses.AnoLectivo.Texto.ToCrystal(True)

            rpt.DataDefinition.FormulaFields("Titulo").Text = titulo.ToCrystal(True)
            rpt.DataDefinition.FormulaFields("NumeroAta").Text = ata.Numero.ToString.ToCrystal(True)
            rpt.DataDefinition.FormulaFields("Introduzcao").Text = introduzcao.ToCrystal(True)
            rpt.DataDefinition.FormulaFields("Anexos").Text = anexos.ToCrystal(True)
            rpt.SetFormula("footer", comrodape)
            rpt.SetFormula("EmDuasPaginas", folhaSeparada)

            rpt.DataDefinition.FormulaFields("CargoDireccao").Text = appl.Escola.TipoOrgaoGestao.ToCrystal(True)

            rpt.Subreports("CR_OrdemTrabalhos").Database.Tables(0).SetDataSource(ordemDiaDt)
            rpt.Subreports("EB211_ActaDepartamento_Docentes").Database.Tables(0).SetDataSource(cqcDt)

            Using asdt = New DataTable()
                asdt.Columns.Add("AssuntosTratadosActa", GetType(String))
                asdt.AcceptChanges()

                ' TextoAta is passed through MidToList with a size of 65000. Each resulting piece
                ' is trimmed and added as its own row of the discussed-matters subreport.
                For Each drr In UiExtensions.MidToList(ata.TextoAta, 65000)
                    asdt.Rows.Add(drr.Trim())
                Next
                asdt.AcceptChanges()
                rpt.Subreports("Sub_AsuntosTratadosDeliberados").Database.Tables(0).SetDataSource(asdt)
            End Using

            ' Copy is used so that adding the FSE column does not change the shared application
            ' logo table.
            Dim rdt = appl.Logo.Copy()
            rdt.Columns.Add("FSE", GetType(Byte()))
            rdt.AcceptChanges()
            ' This writes to row 0, so the logo table needs at least one row. When comLogotipoFSE
            ' is False, the FSE cell is left empty.
            If comLogotipoFSE Then rdt.Rows(0)("FSE") = (New InovarServices.EnsinoBasico.ImagensService()).DaLogotipoFundoSocialRelatoriosByte(1)
            rpt.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("NomeMod").Text = NomeReduzidoRelatorio.ToCrystal(True)
            rpt.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("MoradaEscola").Text = (appl.Escola.Morada & " - " & appl.Escola.CodigoPostal).ToCrystal(True)
            rpt.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("TelEscola").Text = appl.Escola.Telefone.ToCrystal(True)
            rpt.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("FaxEscola").Text = appl.Escola.Fax.ToCrystal(True)
            rpt.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("EmailEscola").Text = appl.Escola.Email.ToCrystal(True)
            ' CStr of a Boolean gives "True" or "False" as the formula text.
            rpt.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("MostraDataImpressao").Text = CStr(comDataImpressao)
            rpt.Subreports("Sub_EB_rodape_A4_vertical_3").Database.Tables(0).SetDataSource(rdt)
            ' PDF output is read into bytes directly. Word output is compressed with a ".doc"
            ' entry name before it is stored in _pdf.
            If tipo = DownloadContentType.PDF Then
                _pdf = rpt.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat).ToByteArray(8192)
            ElseIf tipo = DownloadContentType.Word Then
                Dim ds = rpt.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.WordForWindows)
                _pdf = Zip.CompressStreamsToByteArray(ds, ".doc")
            End If

            If _send Then
                SendFile(_pdf, NomeReduzidoRelatorio & extensao, tipo)
            Else
                ' With _send False, the bytes go out as an ImprimeRelatorio message tagged with
                ' the session id instead of being sent as a file.
                Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, extensao, tipo))
            End If
            rpt.Close()
        End Using


        ' These two tables are disposed by hand after the report; asdt is disposed by its own
        ' Using.
        ordemDiaDt.Dispose()
        cqcDt.Dispose()
    End Sub

End Class
