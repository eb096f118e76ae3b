Imports Telerik.Reporting
Imports InovarAlunos.EnsinoBasico.Paginas
Imports System.Linq
Imports Relatorios.Alunos
Imports InovarDal
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports InovarMais.Core
Imports i9.Services.Reports
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports i9.Services.Reports.Imports
Imports InovarAlunos.EnsinoBasico
Imports Gizmox.WebGUI.Forms

Public Class EB031e
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True so a click from the toolbar publishes; the Print(send) overload overwrites
    ''' it before printing, and PrintIt passes it to PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds what PublishWithFileName returned for the last run; PDF exposes it and it stays
    ''' Nothing until PrintIt has run.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Built from the runtime type name and the current ButtonText, so it follows any later
            ' change to ButtonText.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only these two teaching levels are declared for this report.
            Return New NivelEnsino() {NivelEnsino.CicloPreparatorio, NivelEnsino.Secundario3Ciclo}
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Stored in a field because the print flow continues through the dialog callback and the
        ' task, and PrintIt reads the flag only at the end.
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim lReturn As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Enum members are iterated as Integer and converted back to the key type, so each
            ' ReportDataNeeded member maps to False and the report asks for no preloaded data.
            For Each value As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
                lReturn(value) = False
            Next

            Return lReturn
        End Get
    End Property

    Public WriteOnly Property ComSombreado As Boolean
        Set(value As Boolean)
            _ComSONS = value
        End Set
    End Property

    Dim _ComSONS As Boolean

    Public Sub New()
        MyBase.New
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB031e")
        ButtonToolTip = "Pauta de avaliação - Provas de equivalência à frequência"

        ' The click handler is the private Print, which opens the selection dialog rather than
        ' printing directly.
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))
        ' The dialog passes the chosen school, level, phase, classes, output type, extension and
        ' name format back through SelecionouOpcoes into Imprime.
        Dim form As New JEscolhe_NivelEnsino_Turmas_EB031e() With {.SelecionouOpcoes = AddressOf Me.Imprime}
        form.ShowDialog()
    End Sub

    Private Sub Imprime(escola As String, FK_NivelEnsino As NivelEnsino, Fase As Integer, FK_Turmas As List(Of Integer), tipo As DownloadContentType, extensao As String, formatoNome As FormatoNomeAluno)
        Dim session = SessionHelper.GetFromSession()
        ' PK_Turma starts as the first selected class, or 0 when the list is empty; JoinPages
        ' overwrites it per class when the list has entries.
        Dim dto = New MyData(FK_Turmas, FK_Turmas.FirstOrDefault, FK_NivelEnsino, Fase, session.AnoLectivo.Inteiro, session.AnoLectivo.Texto, ApplicationHelper.GetFromApplication.Escola.ID, escola, formatoNome)
        Dim config = New PrePrintDTO() With {.Formato = tipo, .Extensao = extensao}
        dto.Config = config

        Dim task As New ASyncTask()
        ' JoinPages gets dto and builds pages through AddPage; PrintIt gets config and publishes
        ' those pages, so it must run after JoinPages has finished.
        task.Run(AddressOf JoinPages, dto, AddressOf PrintIt, config)
    End Sub

    Private Sub JoinPages(param As Object)
        Dim dto = DirectCast(param, MyData)
        Me.Cursor = Cursors.WaitCursor

        ' Class records are looked up once for all selected keys; the year names are then fetched
        ' for the distinct year keys of those classes.
        Dim dTurmas = UtilService.HashTurma(dto.PKs_Turma)
        Dim lTurmas = dTurmas.Values.ToList

        Dim dAnosEscolares = UtilService.HashNomeAnoEscolar(lTurmas.Select(Function(x) x.Fk_Ano).Distinct)

        If dto.PKs_Turma.Count > 0 Then
            For Each PK_Turma In dto.PKs_Turma
                ' PreparaImpressao and ImprimeMapa031 read dto.PK_Turma, not only the pkTurma
                ' argument, so the current class must be stored on dto before each call.
                dto.PK_Turma = PK_Turma

                Dim turma = dTurmas(dto.PK_Turma)

                Dim s As CurriculosService = New CurriculosService()
                ' True when the class's course internal code is one of the three listed values;
                ' the flag is passed on to choose the set of official subjects.
                Dim lProvFreqPrgSDT As Boolean = s.DaCursoDaTurma(dto.PK_Turma).CodigoInterno.IsIn({632, 633, 634})

                Dim lDisciplinas = ProvasEquivFreq.ProvasEquivFreqService.DaDisciplinasOficiaisDoNivel(dto.NivelEnsino, dto.AnoLectivo, lProvFreqPrgSDT)
                UtilService.HashDisciplinas(lDisciplinas.Values.Select(Function(x) x.FK_Disciplina)).Values.ToList()

                PreparaImpressao(lDisciplinas, dto, dto.PK_Turma, dAnosEscolares(turma.Fk_Ano).NomeAbreviadoParaTurma, turma.Designacao, dto.FormatoNome)
            Next
        Else
            Dim turma = dTurmas(dto.PK_Turma)

            Dim s As CurriculosService = New CurriculosService()
            Dim lProvFreqPrgSDT As Boolean = s.DaCursoDaTurma(dto.PK_Turma).CodigoInterno.IsIn({632, 633, 634})

            Dim lDisciplinas = ProvasEquivFreq.ProvasEquivFreqService.DaDisciplinasOficiaisDoNivel(dto.NivelEnsino, dto.AnoLectivo, lProvFreqPrgSDT)
            UtilService.HashDisciplinas(lDisciplinas.Values.Select(Function(x) x.FK_Disciplina)).Values.ToList()

            PreparaImpressao(lDisciplinas, dto, dto.PK_Turma, dAnosEscolares(turma.Fk_Ano).NomeAbreviadoParaTurma, turma.Designacao, dto.FormatoNome)
        End If

        Me.Cursor = Cursors.Default
    End Sub


    Private Sub PrintIt(param As Object)
        Dim config = DirectCast(param, PrePrintDTO)
        _pdf = PublishWithFileName(_send, config, NomeReduzidoRelatorio)
    End Sub


    ''' <summary>
    ''' Each class is printed independently, so one class can give several pages.
    ''' </summary>
    Private Sub PreparaImpressao(lDisciplinas As Dictionary(Of Integer, ProvasEquivFreq.DTODisciplinaProvaEquiv), dto As MyData, pkTurma As Integer, AnoTurma As String, Turma As String, formatoNome As FormatoNomeAluno)
        ' A local instance; inside this method the name UtilService means this object, not the
        ' UtilService used in JoinPages.
        Dim UtilService As New GLOBAL_.UtilService()

        ' The subject dictionary is split with an argument of 10; each partition gets its own
        ' Listar call and its own page, with columns numbered from 1 within that partition.
        Dim partitions As List(Of List(Of KeyValuePair(Of Integer, ProvasEquivFreq.DTODisciplinaProvaEquiv))) = UtilService.GetSplittedList(lDisciplinas, 10)

        For Each list In partitions
            Dim dict As Dictionary(Of Integer, ProvasEquivFreq.DTODisciplinaProvaEquiv) = list.ToDictionary(Function(k) k.Key, Function(v) v.Value)

            Dim service As InovarServices.EnsinoBasico.Impressao.EB031E = New InovarServices.EnsinoBasico.Impressao.EB031E()
            ' Only one class is passed, so the result is indexed by that same class key.
            Dim dDados As Dictionary(Of Integer, DataTable) = service.Listar(dict, New Integer() {dto.PK_Turma}, dto.NivelEnsino, dto.Fase, dto.AnoLectivo, dto.FK_Escola, formatoNome)

            ImprimeMapa031(dict, dto, dDados(dto.PK_Turma), AnoTurma, Turma, formatoNome)
        Next
    End Sub

    Private Sub ImprimeMapa031(disciplinas As Dictionary(Of Integer, ProvasEquivFreq.DTODisciplinaProvaEquiv), dto As MyData, dt As DataTable, AnoTurma As String, Turma As String, formatoNome As FormatoNomeAluno)
        ' A class with no rows for this partition adds no page.
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim Legenda As String = "PE: Prova escrita, PO: Prova oral; PP: Prova prática; CF: Classificação final; F: Faltou;"
        Dim Disciplina As DALENSINOBASICO.Disciplina
        Dim MyDisciplina_ As ProvasEquivFreq.DTODisciplinaProvaEquiv
        Dim footerData = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

        ' The phase text is formatted from the number, e.g. Fase 2 gives "2ª fase".
        Dim Mapa As New EB031_PautaEquivalenciaFrequencia(NomeReduzidoRelatorio, dto.AnoLectivoTexto, AnoTurma, dto.Escola, dto.NivelEnsino.GetDescription(), "{0}ª fase".FormatWith(dto.Fase), Turma, Legenda, footerData.NomeOrgaoGestao, footerData.OrgaoGestao, False, False, "--", False, "", "", footerData.MostraLogoFSE)

        Dim Conteudo As New Dictionary(Of String, Object)
        Dim dList = disciplinas.ToList
        Dim MAXDISCIPLINAS As Integer = dList.Count
        ' i is the 1-based position within this partition and matches the numbered columns of dt,
        ' e.g. the third subject reads PE3, PO3, PP3 and CF3 and writes Disc3doCabecalho.
        For i = 1 To MAXDISCIPLINAS
            Dim d = dList(i - 1)

            ' A subject whose key is in GetIdsDisciplinaTIC loses its header only when every row
            ' is blank in all four of its columns; other subjects always get one.
            If ProvasEquivFreq.ProvasEquivFreqService.GetIdsDisciplinaTIC.Contains(d.Value.FK_Disciplina) Then

                Dim PEs = GetColumnValues(dt, "PE" & i)
                Dim POs = GetColumnValues(dt, "PO" & i)
                Dim PPs = GetColumnValues(dt, "PP" & i)
                Dim CFs = GetColumnValues(dt, "CF" & i)

                If _
                    PEs.All(Function(x) String.IsNullOrWhiteSpace(x)) AndAlso
                    POs.All(Function(x) String.IsNullOrWhiteSpace(x)) AndAlso
                    PPs.All(Function(x) String.IsNullOrWhiteSpace(x)) AndAlso
                    CFs.All(Function(x) String.IsNullOrWhiteSpace(x)) Then

                    ' Skipping leaves a gap in the header keys, e.g. if subject 2 is skipped there
                    ' is no Disc2doCabecalho while Disc1 and Disc3 exist.
                    Continue For

                End If
            End If

            MyDisciplina_ = d.Value
            Disciplina = New DALENSINOBASICO.Disciplina(d.Value.FK_Disciplina)
            ' For this subject key the last two characters of the subject's name are appended to
            ' the short name, e.g. a name ending in "12" gives "NomeReduzido 12"; the name needs
            ' at least two characters for Substring.
            If MyDisciplina_.FK_Disciplina = 379 Then
                Conteudo.Add("Disc{0}doCabecalho".FormatWith(i), Disciplina.NomeReduzido & " " & MyDisciplina_.Disciplina.Substring(MyDisciplina_.Disciplina.Length - 2))
            Else
                Conteudo.Add("Disc{0}doCabecalho".FormatWith(i), Disciplina.NomeReduzido)
            End If
        Next

        Dim oUtil = New GLOBAL_.UtilService
        Dim oCabecalho = New EB031_PautaEquivalenciaFrequencia.Formula.Nota()
        ' The keys of Conteudo are the names under which the header values are set on oCabecalho.
        oUtil.SetValuesOfDictionaryTo(Conteudo, oCabecalho)

        Mapa.AddSource(dt)
        Mapa.SetCabecalhoDaTabela(oCabecalho)
        Mapa.SetToReport()

        ' Queues the page in the chosen output format; PrintIt later publishes everything queued.
        AddPage(Mapa, dto.Config.Formato, dto.Config.ExcelComRodape)
    End Sub


    ''' <summary>
    ''' Returns one string per row, in row order, passing an empty string as the fallback for the
    ''' column lookup.
    ''' </summary>
    Private Function GetColumnValues(dt As DataTable, columnName As String) As List(Of String)
        Dim lReturn = New List(Of String)

        For Each row As DataRow In dt.Rows
            lReturn.Add(Data.DataRows.Try(row, columnName, ""))
        Next

        Return lReturn
    End Function

#Region "MyData"
    ''' <summary>
    ''' Carries the selection from Imprime through the task into JoinPages and the page builders;
    ''' PK_Turma is mutable state holding the class currently being printed.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

#Region "Configuração"
        ''' <summary>
        ''' Set after construction in Imprime; ImprimeMapa031 reads Formato and ExcelComRodape from
        ''' it when adding pages.
        ''' </summary>
        Public Property Config As PrePrintDTO
#End Region

#Region "Novos"
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Property NivelEnsino As NivelEnsino
        Public Property Fase As Integer
        Public Property AnoLectivo As Integer
        Public Property AnoLectivoTexto As String
        Public Property FK_Escola As Integer
        Public Property Escola As String
        Public Property FormatoNome As FormatoNomeAluno

        Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer, NivelEnsino As NivelEnsino, Fase As Integer, AnoLectivo As Integer, AnoLectivoTexto As String, FK_Escola As Integer, Escola As String, formatoNome As FormatoNomeAluno)
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.NivelEnsino = NivelEnsino
            Me.Fase = Fase
            Me.AnoLectivo = AnoLectivo
            Me.AnoLectivoTexto = AnoLectivoTexto
            Me.FK_Escola = FK_Escola
            Me.Escola = Escola
            Me.FormatoNome = formatoNome
        End Sub


#End Region

    End Class
#End Region


End Class
