Option Strict On
Option Explicit On
Option Infer On

Imports EnsinoBasico.Msg
Imports System.Drawing
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports MembershipRolesProfiles.RGPD

Public Class CEF004
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

#Region "Propriedades - Interface IAmReportButton"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

#End Region

#Region "Campos"

    ''' <summary>
    ''' Stays True unless a Print overload sets it.
    ''' </summary>
    Private _send As Boolean = True
    Private _autoclicked As Boolean
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _extensao As String
    Private _tipo As DownloadContentType
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ' Tem de estar ao nível da class para poder enviar o pdf para o click
    Private lpdf As New List(Of IO.Stream)
    Private iDsAlunos As New List(Of Integer)
#End Region

    ''' <summary>
    ''' The constructor creates PrePrintConfis so the auto-clicked path can set format and extension
    ''' without the dialog.
    ''' </summary>
    Public Class MyDto
        Inherits DTOReport

        Public Sub New()
            PrePrintConfis = New PrePrintDTO
        End Sub

        Private _LocalidadeEscola As String

        Public Property LocalidadeEscola() As String
            Get
                Return _LocalidadeEscola
            End Get
            Set(ByVal value As String)
                _LocalidadeEscola = value
            End Set
        End Property
    End Class

    Public Sub New(autoclicked As Boolean)
        _autoclicked = autoclicked

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF004")
        Me.ButtonToolTip = "Certidão Habilitação"

        'Print
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Overloads Sub Print(send As Boolean, tipo As DownloadContentType, extensao As String)
        _send = send
        _tipo = tipo
        _extensao = extensao
        Print()
    End Sub

#Region "Interface - IHaveNiveisDeEnsino"

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

#End Region

#Region "IHaveDadosSensiveis Members"

    ''' <summary>
    ''' Every flag starts False so that only student data is declared as needed.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(item) = False
            Next
            res(ReportDataNeeded.Aluno) = True
            Return res
        End Get
    End Property

#End Region

    Private Overloads Sub Print()
        Dim data As SessionHelper = SessionHelper.GetFromSession
        ' At least a selected student or one enrolment is needed; otherwise the method warns and
        ' stops.
        If data.Report.FK_Aluno = 0 AndAlso data.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        ' User entity, IP and view name are captured here so the log written from Finish carries
        ' the caller's details.
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio

        ' Auto-clicked runs skip the PrePrint dialog. Format and extension come from the Print
        ' overload that takes them, and the per-student overload is called directly rather than
        ' through the asynchronous task.
        If _autoclicked Then
            ' Quando é autoclicado (por exemplo no carde do diploma) não temos PrePrint. Tb podemos emitir mais do que 1 relatório ao mesmo tempo
            Dim autoDto As New MyDto
            autoDto.PrePrintConfis.Formato = Me._tipo
            autoDto.PrePrintConfis.Extensao = Me._extensao
            autoDto.LocalidadeEscola = UtilsNewLayout.GetLocalidadeEscola()
            Imprime(autoDto)
            Finish(autoDto)
            Exit Sub
        End If

        ' The yes/no answer sets AssinaturaPeloOrgaoGestao, which chooses the management body over
        ' the head of administrative services as signer.
        Dim assinatura As Action(Of Boolean, PrePrintDTO) = Sub(x, opcoes) opcoes.AssinaturaPeloOrgaoGestao = x
        PrePrint.Open(AddressOf Imprime,
                      Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Assinatura pelo órgão de gestão", assinatura}))
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim tarefa As New ASyncTask(300, "", Nothing)
        Dim dto As New MyDto
        dto.PrePrintConfis = data
        dto.LocalidadeEscola = UtilsNewLayout.GetLocalidadeEscola()
        tarefa.Run(Sub() Imprime(dto), Sub() Finish(dto))
    End Sub

    Private Sub Imprime(data As MyDto)
        iDsAlunos.Clear()
        'tenho de fazer a verificacao para todas as matriculas da pessoa
        Dim pks = data.MySession.Report.Matriculas.Values.ToList()
        ' Enrolment keys and the selected student are merged without duplicates, so each key is
        ' checked once even when FK_Aluno is also in Matriculas. An unset FK_Aluno (0) is not added.
        If data.MySession.Report.FK_Aluno <> 0 AndAlso Not pks.Contains(data.MySession.Report.FK_Aluno) Then
            pks.Add(data.MySession.Report.FK_Aluno)
        End If
        ' ver se o aluno possui e CEF 2 e 3 C
        For Each PK In pks
            VeQualReportImprime(PK, data)
        Next
    End Sub

    ' ver se o aluno possui e CEF 2 e 3 C
    Private Sub VeQualReportImprime(pkAluno As Integer, data As MyDto)
        Dim percurso = New GLOBAL_.AlunoService().VerificaPercursoAluno(pkAluno)
        Dim percurso2ciclo = percurso(NivelEnsino.SEGUNDO_CICLO)
        Dim percurso3ciclo = percurso(NivelEnsino.TERCEIRO_CICLO)
        Dim percursoSecundario = percurso(NivelEnsino.SECUNDÁRIO)

        If percurso2ciclo.IsCEF Then
            ' IsCEF is the only guard before Max, so a CEF path needs at least one year: Max on an
            ' empty integer list throws. The latest year drives the check and the level name.
            Dim fkAno As Integer = percurso2ciclo.FK_Anos.Max
            Dim check = New ImpressoesServiceNovoLayout().VerificaSeImprimeCertidaoEQual(pkAluno, fkAno)
            If check.Item1 Then
                ' que deverá apresentar a classificação no Ensino Básico Geral ou com estabelecimentos com planos de estudo próprio (superior a nível), certificação escolar, habilitação escolar ou certificação de conclusão de cursos educação forma
                Dim dt As System.Data.DataTable = New ImpressaoCEFService().ImprimirMapaCEF04_2Ciclo(pkAluno)
                If dt.Rows.Count > 0 Then
                    ' The same student can be added once per level, up to three times, so
                    ' SaveRGPDLog applies Distinct. A Nothing stream is still added here, and
                    ' Finish removes it later.
                    lpdf.Add(Imprime(pkAluno, dt, fkAno, data))
                    iDsAlunos.Add(pkAluno)
                End If
            End If
        End If

        If percurso3ciclo.IsCEF Then
            Dim fkAno As Integer = percurso3ciclo.FK_Anos.Max
            Dim check = New ImpressoesServiceNovoLayout().VerificaSeImprimeCertidaoEQual(pkAluno, fkAno)
            If check.Item1 Then
                ' que deverá apresentar a classificação no Ensino Básico Geral ou com estabelecimentos com planos de estudo próprio (superior a nível), certificação escolar, habilitação escolar ou certificação de conclusão de cursos educação forma
                Dim dt As DataTable = New ImpressaoCEFService().ImprimirMapaCEF04_3Ciclo(pkAluno)
                If dt.Rows.Count > 0 Then
                    lpdf.Add(Imprime(pkAluno, dt, fkAno, data))
                    iDsAlunos.Add(pkAluno)
                End If
            End If
        End If

        If percursoSecundario.IsCEF Then
            Dim fkAno As Integer = percursoSecundario.FK_Anos.Max
            Dim check = New ImpressoesServiceNovoLayout().VerificaSeImprimeCertidaoEQual(pkAluno, fkAno)
            If check.Item1 Then
                ' que deverá apresentar a classificação no Ensino Básico Geral ou com estabelecimentos com planos de estudo próprio (superior a nível), certificação escolar, habilitação escolar ou certificação de conclusão de cursos educação forma
                Dim dt As DataTable = New ImpressaoCEFService().ImprimirMapaCEF04_SEC(pkAluno)
                If dt.Rows.Count > 0 Then
                    lpdf.Add(Imprime(pkAluno, dt, fkAno, data))
                    iDsAlunos.Add(pkAluno)
                End If
            End If
        End If
    End Sub

    Private Function Imprime(pkAluno As Integer, dt As DataTable, fkAno As Integer, data As MyDto) As IO.Stream
        Dim ident = New IdentAluno(pkAluno)

        Dim serviceUTIL As New InovarServices.GLOBAL_.UtilService
        Dim matService As New MatriculaService
        Dim curricService As New CurriculosService()

        Dim dtoMoradaNaturalidadeAluno = New InovarServices.EnsinoBasico.AlunoService().Get_DadosMoradaNaturalidade(pkAluno)

        ' Buscar a data de conclusao do aluno
        Dim dados_matricula_aluno = New MatriculasNovoLayoutService().DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno)
        ' verificar se conseguiu ir buscar a lista
        If dados_matricula_aluno.Count = 0 Then Return Nothing

        ' data de conclusão
        Dim dta_Conclusao As String = ""
        ' The first enrolment with a valid conclusion date wins. With none, DataConclusao falls
        ' back to the school-year text.
        Dim aux_Dta_Conclusao = (From m In dados_matricula_aluno Where Utils.EData(m.DataConclusao))
        If aux_Dta_Conclusao.Count > 0 Then dta_Conclusao = aux_Dta_Conclusao(0).DataConclusao

        ' Tentar retirar o nome da pessoa
        Dim nomeChefeSAEs As String = ""
        Dim cargoSAE As String = ""


        If data.PrePrintConfis.AssinaturaPeloOrgaoGestao Then
            cargoSAE = Trim(data.MyApp.Escola.TipoOrgaoGestao)
            nomeChefeSAEs = Trim(data.MyApp.Escola.NomeOrgaoGestao)
        Else
            cargoSAE = Trim(data.MyApp.Escola.TipoChefeServicosAdministrativos)
            nomeChefeSAEs = Trim(data.MyApp.Escola.NomeChefeServicos)
        End If

        ' Criar o relatório
        Using rpt As New CEF004_CertidaoCEF2Anos
            ' Subreport 0 is filled as the header and subreport 1 as the footer, so the report
            ' layout must keep that order.
            data.FillHeader(rpt.Subreports(0))
            rpt.SetFormula("ChefeSAE", nomeChefeSAEs)
            rpt.SetFormula("CargoServicosAdministrativos", cargoSAE)
            rpt.SetFormula("NomeEscola", data.MyApp.Escola.Nome)
            rpt.SetFormula("NomeAluno", ident.Nome)
            rpt.SetFormula("NomePai", ident.Pai)
            rpt.SetFormula("NomeMae", ident.Mae)
            rpt.SetFormula("DataNascimento", ident.Nascimento.To_ddmmyyyy_ZeroPadded)

            rpt.SetFormula("Freguesia", dtoMoradaNaturalidadeAluno.Naturalidade.Freguesia)
            rpt.SetFormula("Concelho", dtoMoradaNaturalidadeAluno.Naturalidade.Concelho)

            rpt.SetFormula("ConcelhoEscola", data.LocalidadeEscola)

            rpt.SetFormula("NumProcAluno", CStr(ident.NumeroProcesso))
            rpt.SetFormula("Estrangeiro", dtoMoradaNaturalidadeAluno.Naturalidade.Estrangeiro)
            rpt.SetFormula("Naturalidade", dtoMoradaNaturalidadeAluno.Naturalidade.NaturalidadePais)


            ' A certidão apresenta "frequenta" no estado se aprovação e "concluiu" nas restantes
            ' Ver se fez o nível de ensinoTodo ou não (Com apresentação do nome do ano de escolaridade)
            Dim FezNivelEnsinoTodo As Boolean = CBool(dt.Rows(0)("FezNivelEnsinoTodo"))
            Dim NomeEnsino As String = ""
            If FezNivelEnsinoTodo Then
                NomeEnsino = New InovarDal.DALMISI.NivelEnsino(New NomeAnoEscolar(fkAno).Fk_NivelEnsino).Designacao
            Else

                ' Verificar se o aluno não pertence ao Programa PIEF OU Turmas Nocturnas
                NomeEnsino = New MatriculasNovoLayoutService().DaUltimoNomeNivelEnsinoDoAluno(pkAluno, False)
            End If

            ' Media
            Dim tryMedia As Integer = InovarMais.Core.Extensions.Data.DataRows.Try(dt.Rows(0), "Media", 0)


            ' Vem o curso da especialização do Aluno. Curso simple
            Dim matPK As Integer = dados_matricula_aluno(0).PK_Matricula
            Dim pkTurma As Integer = matService.Get_PKTurma(matPK)
            Dim curso As DTOCursoTurma = curricService.DaCursoDaTurma(pkTurma)

            ' Campos
            rpt.SetFormula("Concluiu_Frequenta", If(FezNivelEnsinoTodo OrElse tryMedia > 0, "concluiu", "frequenta"))
            rpt.SetFormula("DataConclusao", If(dta_Conclusao = "", data.MySession.AnoLectivo.Texto, dta_Conclusao))
            rpt.SetFormula("Ciclo", NomeEnsino)
            rpt.SetFormula("Curso", curso.Nome)
            rpt.SetFormula("Mencao", If(FezNivelEnsinoTodo OrElse tryMedia > 0,
                                        ", certificação escolar com " & tryMedia & " (" & serviceUTIL.PorExtenso(tryMedia) & ")", ""))

            ' Tabela
            rpt.Database.Tables(0).SetDataSource(dt)

            ' Footer
            data.FillFooterCEF(rpt.Subreports(1), Me.NomeReduzidoRelatorio)

            ' "Parar" o relatório
            Dim ficheiro As IO.Stream = Nothing
            ' A format other than PDF or DOC leaves the stream Nothing.
            If data.PrePrintConfis.Formato = DownloadContentType.PDF Then
                ficheiro = rpt.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat)
            ElseIf data.PrePrintConfis.Formato = DownloadContentType.DOC Then
                ficheiro = rpt.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.WordForWindows)
            End If
            ' The report is closed after export and before the stream is returned. The Using block
            ' also disposes it.
            rpt.Close()

            ' Retornar Relatório
            Return ficheiro
        End Using
    End Function

    Private Sub Finish(data As MyDto)
        ' Retirar os nuloes que possam aparecer nos alunos
        lpdf.RemoveAll(Function(stream As IO.Stream) stream Is Nothing)

        ' Existe algum PDF para exportr?
        If lpdf.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _pdf = Nothing
            Exit Sub
        End If

        ' se formato = PDF
        If data.PrePrintConfis.Formato = DownloadContentType.PDF Then
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, lpdf, False)
            ' se ZIP
        Else
            _pdf = Zip.CompressStreamsToByteArray(lpdf, ".doc")
        End If

        ' True by default, so a plain click downloads. False hands the bytes to the bus under this
        ' SessionId.
        If _send = True Then
            SendFile(_pdf, Me.NomeReduzidoRelatorio & data.PrePrintConfis.Extensao, data.PrePrintConfis.Formato)
        Else
            Bus.Publish(Of ImprimeRelatorio)(New ImprimeRelatorio(SessionId, _pdf, Me.NomeReduzidoRelatorio, data.PrePrintConfis.Extensao, data.PrePrintConfis.Formato))
        End If

        ' Libertar o espaço
        UiExtensions.Clean(lpdf)
        ' The log runs only after delivery. When nothing was printed, the method exits earlier and
        ' logs nothing.
        SaveRGPDLog(iDsAlunos)
    End Sub


    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If Not idsAlunos.HasItems Then Exit Sub
        ' The birth date is the personal attribute printed by the DataNascimento formula.
        Dim atributos As New List(Of String)({"Data de nascimento"})
        Dim ents = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList)
        Dim log = RGPD_Helper.BuildLog(_ip, _vista, ents, atributos, _entUtilizador)
        RGPD_Helper.SaveRGPDLog(log)
    End Sub
End Class
