' Adds a report button that prints the minutes of the department or group meeting identified by
' ReportingHelper.IDAtaDepartamento. A click checks that a minute is selected and opens the
' JOpsAta dialog, which passes the chosen options to Generate. Generate loads the minute and
' builds DataTables for the agenda points, participants and discussion text. It also composes the
' opening paragraph in words, fills a Crystal report's formula fields and subreports, and exports
' it as PDF or zipped Word into _pdf. The result is then either sent as a file or published on the
' Bus, depending on _send, which Print(send) sets.
Imports Telerik.Reporting
Imports InovarMais.Core.Extensions.Streams
Imports i9.Services.Reports
Imports InovarDal
Imports InovarDal.DataAcessFactorys.AtasDepartamentoFactory
Imports InovarDal.DataAcessFactorys.DepartamentosFactory
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarDal.DALIMAGENS
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Collections
Imports System.Linq

Public Class EB211
    Inherits ButtonReport
    Implements IAmReportButton

    ''' <summary>
    ''' Keeps the value from the last Print(send) call; a plain click uses it too.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

#Region "Implementações relatórios para portal da transparência"


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB211")
        Me.ButtonToolTip = "Ata da reunião"
        ' The click calls the private Print, which only opens the options dialog.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The certification naming is applied to ButtonText, which the constructor already
            ' built with the same helper; this value names the exported file and appears in the
            ' footer.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded member gets a key, and all of them are False.
            For Each o In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(o) = False
            Next
            Return dict
        End Get
    End Property


#End Region

#Region "Imprimir"

    Private Sub Print()
        ' 0 means no minute is chosen, so a warning is shown and the dialog never opens.
        If ReportingHelper.IDAtaDepartamento = 0 Then MyMsg.W("Não selecionou ata.") : Exit Sub
        Dim opcoes As New JOpsAta

        opcoes.Populate(Not ReportingHelper.AtaDepartamentoCanUseWord)
        ' The dialog calls Generate with the selected options.
        opcoes.SelecionouOpcoes = AddressOf Generate
        opcoes.ShowDialog()
    End Sub

    Private Sub Generate(folhaSeparada As Boolean, comrodape As Boolean, tipo As DownloadContentType, extensao As String, comAnexo As Boolean, comDataImpressao As Boolean, comParticipantes As Boolean, logosUsamConfigGeral As Boolean, comLogotipoFSE As Boolean, nomeReduzido As Boolean)
        ' The minute id is read again here, so it must still be set when the dialog returns.
        Dim ata = GetAta(ReportingHelper.IDAtaDepartamento)
        Dim config = ApplicationHelper.GetFromApplication
        Dim selected = SessionHelper.GetFromSession
        Dim util As New UtilService
        Dim pServ As New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout


        'Inicio da impressao do relatorio

        'Pontos da ordem de trabalho
        Dim dtPontosOrdemTrabalho As New DataTable
        dtPontosOrdemTrabalho.Columns.Add("NumeroPonto", GetType(String))
        dtPontosOrdemTrabalho.Columns.Add("DescricaoPonto", GetType(String))
        dtPontosOrdemTrabalho.AcceptChanges()


        ' Points are numbered from 1 in agenda order, so the third item gets NumeroPonto 3; the
        ' Integer is stored in a String column.
        Dim c As Integer = 1
        For Each ponto In ata.OrdemDeTrabalhos

            dtPontosOrdemTrabalho.Rows.Add(c, ponto)
            c = c + 1

        Next


        'Docentes
        Dim dtdocente As New DataTable
        dtdocente.Columns.Add("Disciplina", GetType(String))
        dtdocente.Columns.Add("Docente", GetType(String))
        dtdocente.AcceptChanges()

        Dim lista As New List(Of Tuple(Of String, String))

        If comParticipantes Then
            ' GruposDepartamento maps a group name to participant ids; ids of 0 or less are
            ' skipped.
            For Each parComparicao In ata.GruposDepartamento
                For Each nid In parComparicao.Value
                    Dim disciplina = ""
                    If nid > 0 Then
                        disciplina = "Docente"
                        ' The role is plain Docente, or coordinator with the group name in
                        ' brackets when ProfessorCoordenadorDeGrupo is true for this group.
                        If ProfessorCoordenadorDeGrupo(nid, parComparicao.Key) Then disciplina = "Coordenador de grupo (" & parComparicao.Key & ")"
                        Dim title = If(nomeReduzido,
                                       pServ.DaNomeReduzidoProfessor(nid),
                                       pServ.DaNomeProfessor(nid))


                        ' Deduplication is by displayed name, so a teacher in several groups is
                        ' listed once with the role from the first group visited.
                        If Not lista.Exists(Function(x) x.Item2 = title) Then lista.Add(New Tuple(Of String, String)(disciplina, title))

                    End If
                Next
            Next

            ' Other participants take their service as the role and are checked against the same
            ' name list, so a name already listed is not added again.
            For Each oel In ata.OutrosElementos
                Dim disciplina = oel.Servico
                Dim title = oel.Nome

                If Not lista.Exists(Function(x) x.Item2 = title) Then lista.Add(New Tuple(Of String, String)(disciplina, title))

            Next
        End If

        ' Rows are added sorted by name, not by role; when comParticipantes is False the table
        ' stays empty.
        lista.OrderBy(Function(x) x.Item2).ForEach(Sub(f) dtdocente.Rows.Add(f.Item1, f.Item2))

        'Numeros Do Anexo

        Dim strAnexos As String = ""


        ' Annexes are listed only when the minute has annex ids and comAnexo is set; otherwise
        ' Anexos is an empty string.
        If ata.IdsAnexos.Count > 0 Then
            If comAnexo Then
                Dim ficheiros As List(Of FicheirosEquipaPedagogicaActa) = ((New FicheirosEquipaPedagogicaActaCollection()).Where(FicheirosEquipaPedagogicaActa.Columns.Pk_FicheirosEquipaPedagogicaActas, SubSonic.Comparison.In, ata.IdsAnexos)).Load().ToList()
                Dim res = ficheiros.OrderBy(Function(x) x.Numero)
                ' Gives one line per file, ordered by Numero, as number - description, joined with
                ' CRLF.
                strAnexos = String.Join(vbCrLf, res.Select(Function(x) x.Numero & " - " & x.Descricao))
            End If
        End If



        'Corpo relatório

        Dim textoActa As String = ""
        Dim TipoActa As String = ""

        ' Hour and minutes of the meeting time, written in words.
        Dim horaEscrita = Helper.GetHoraEMinutosPorExtenso(ata.Data.Hour, ata.Data.Minute)

        Dim salaStr = ""
        If ata.IdSala > 0 Then
            salaStr = Dictionaries.Try(SalasService.HashSalasSimples({ata.IdSala}), ata.IdSala, "")
            If Not String.IsNullOrWhiteSpace(salaStr) Then
                ' The room follows the time, with a leading comma only when the time text is not
                ' empty.
                horaEscrita &= If(horaEscrita = "", "", ",") & " na sala " & salaStr
            End If


        End If
        ' Day and year come from PorExtenso2 lowercased and the month from DaNomeMes; the sentence
        ' continues below with the department or group, the chair and the secretary.
        textoActa = "Aos " & util.PorExtenso2(ata.Data.Day).ToLower() & " dias do mês de " & util.DaNomeMes(ata.Data.Month, False) & " do ano de " & util.PorExtenso2(ata.Data.Year).ToLower() & ", pelas " & horaEscrita & ", realizou-se a reunião"

        ' Only department and group minutes get a title and a who-met clause; any other type
        ' leaves TipoActa empty, and the sentence goes straight to the chair.
        If ata.Tipo = IdentOrmModel.Atas.TipoAta.Departamento Then
            Dim departamento = DataAcessFactorys.DepartamentosFactory.GetById(ata.IdDepartamento)
            TipoActa = "Ata da reunião de departamento"
            textoActa &= " do " & departamento.Designacao
        ElseIf ata.Tipo = IdentOrmModel.Atas.TipoAta.Grupo Then
            TipoActa = String.Format("Ata de reunião de grupo ({0})", ata.Grupo)
            textoActa &= " do grupo " & ata.Grupo
        End If

        textoActa &= ", presidida por " & pServ.DaNomeProfessor(ata.IdPresidente) & " e secretariada por " & pServ.DaNomeProfessor(ata.IdSecretario) & ", com a seguinte ordem de trabalhos:"

        'Header 
        Dim logoTableTmp = Reports.EB111.TrataLogotipos(config.Logo, logosUsamConfigGeral)

        ' The Crystal report document is disposed by Using; every subreport source and formula
        ' must be set before the export below.
        Using ds As New EB211_ActaDepartamento
            ds.Subreports("EB_Cabecalho_Oficial_1").Database.Tables(0).SetDataSource(logoTableTmp)
            ds.Subreports("EB_Cabecalho_Oficial_1").DataDefinition.FormulaFields("NomeEscola").Text = config.Escola.NomeImpressao.ToCrystal(True)
            ds.DataDefinition.FormulaFields("AnoLectivo").Text = selected.AnoLectivo.Texto.ToCrystal(True)
            ds.DataDefinition.FormulaFields("Titulo").Text = TipoActa.ToCrystal(True)
            ds.DataDefinition.FormulaFields("NumeroAta").Text = ata.Numero.ToString().ToCrystal(True)
            ds.DataDefinition.FormulaFields("Introduzcao").Text = textoActa.ToCrystal(True)
            ds.DataDefinition.FormulaFields("Anexos").Text = strAnexos.ToCrystal(True)
            ' CStr on a Boolean writes True or False, which the report formulas receive as text.
            ds.DataDefinition.FormulaFields("footer").Text = CStr(comrodape)
            ds.DataDefinition.FormulaFields("EmDuasPaginas").Text = CStr(folhaSeparada)

            ds.DataDefinition.FormulaFields("CargoDireccao").Text = config.Escola.TipoOrgaoGestao.ToCrystal(True)

            ds.Subreports("CR_OrdemTrabalhos").Database.Tables(0).SetDataSource(dtPontosOrdemTrabalho)
            ds.Subreports("EB211_ActaDepartamento_Docentes").Database.Tables(0).SetDataSource(dtdocente)

            Using dtTexto As New DataTable
                dtTexto.Columns.Add("AssuntosTratadosActa", GetType(String))
                dtTexto.AcceptChanges()

                ' Each piece returned by MidToList(65000) becomes one trimmed row of the
                ' discussion subreport.
                For Each ln In ata.TextoAta.MidToList(65000)
                    dtTexto.Rows.Add(ln.Trim())
                Next
                dtTexto.AcceptChanges()
                ds.Subreports("Sub_AsuntosTratadosDeliberados").Database.Tables(0).SetDataSource(dtTexto)
            End Using

            'CR_Rodape_A4_vertical_3
            Dim logoTable As DataTable = config.Logo.Copy

            logoTable.Columns.Add("FSE", GetType(Byte()))
            logoTable.AcceptChanges()

            If comLogotipoFSE Then
                Dim img As New InovarServices.EnsinoBasico.ImagensService
                ' Only the first row gets the FSE logo, so config.Logo must have at least one row
                ' when comLogotipoFSE is set; otherwise the column stays empty.
                logoTable.Rows(0)("FSE") = img.DaLogotipoFundoSocialRelatoriosByte(1)

            End If

            ds.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("NomeMod").Text = NomeReduzidoRelatorio.ToCrystal(True)
            ds.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("MoradaEscola").Text = (config.Escola.Morada & " - " & config.Escola.CodigoPostal).ToCrystal(True)
            ds.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("TelEscola").Text = (config.Escola.Telefone).ToCrystal(True)
            ds.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("FaxEscola").Text = (config.Escola.Fax).ToCrystal(True)
            ds.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("EmailEscola").Text = (config.Escola.Email).ToCrystal(True)
            ds.Subreports("Sub_EB_rodape_A4_vertical_3").DataDefinition.FormulaFields("MostraDataImpressao").Text = CStr(comDataImpressao)
            ds.Subreports("Sub_EB_rodape_A4_vertical_3").Database.Tables(0).SetDataSource(logoTable)

            If tipo = DownloadContentType.PDF Then
                ' PDF bytes are read from the export stream with an 8192 buffer.
                _pdf = ds.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat).ToByteArray(8192)
            ElseIf tipo = DownloadContentType.Word Then
                Dim stream As IO.Stream = ds.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
                ' Word output is the .doc stream compressed into a zip archive, and it is still
                ' stored in _pdf.
                _pdf = Compactor.Zip.CompressStreamsToByteArray(stream, ".doc")
            End If

            ' With _send, the file is sent under the short report name plus the extension from the
            ' dialog; otherwise the bytes go onto the Bus with the session id.
            If _send Then
                SendFile(_pdf, $"{NomeReduzidoRelatorio}{extensao}", tipo)
            Else
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, extensao, tipo))
            End If

            ds.Close()
        End Using

        ' The two tables built above are disposed only after the report that used them has been
        ' closed.
        dtPontosOrdemTrabalho.Dispose()
        dtdocente.Dispose()


    End Sub

#End Region

End Class
