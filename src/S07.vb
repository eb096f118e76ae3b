' Two report buttons print the secondary-school class list: S07 includes the ASE and NEE data, and
' S07a uses the layout without ASE. Print checks that a class or a list of classes is selected,
' then opens the PrePrint dialog with Imprime as its callback. Imprime runs ImprimeMapaES007 once
' per class, which adds one page each, then publishes all pages once into the PDF bytes. Each page
' takes its discipline header and per-discipline enrolled counts from the discipline list and the
' rows returned by the S07/S07A services. Only S07 also writes an RGPD access log for the students
' listed.
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

''' <summary>
''' The Print that the button click runs stores the session and logging context in fields, and the
''' PrePrint callback reads them later, so Imprime relies on Print having run first on the same
''' instance.
''' </summary>
Public Class S07
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Starts as True and is overwritten only by Print(send), so a plain button click publishes
    ''' with send True.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until Imprime has published at least once; afterwards it holds the bytes of
    ''' the last publish.
    ''' </summary>
    Dim _pdf As Byte()

    ''' <summary>
    ''' These three are captured in Print before the dialog opens and are passed unchanged to the
    ''' RGPD log for every class printed.
    ''' </summary>
    Protected _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Protected _ip As String
    Protected _vista As String

    ''' <summary>
    ''' Exposes the bytes from the last Imprime call, not a freshly generated report.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' The button label is built from the type name and the "S07" code, and the click action is
    ''' wired to Print.
    ''' </summary>
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S07")
        Me.ButtonToolTip = "Relação de turma com ASE e NEE (Secundário)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Built from the current ButtonText, which the constructor has already set, so it follows any
    ''' later change to ButtonText.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Lets a caller choose whether the published file is sent, then runs the same flow as a button
    ''' click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is added as False first, so the dictionary always has a key for
    ''' each enum member, and only Turma and Turmas are then switched to True.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each linha As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(linha) = False
            Next
            r(ReportDataNeeded.Turma) = True
            r(ReportDataNeeded.Turmas) = True
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Filled by Print and read by Imprime and ImprimeMapaES007; they are Nothing until Print has
    ''' run.
    ''' </summary>
    Dim _session As SessionHelper
    Dim _appSession As ApplicationHelper

    ''' <summary>
    ''' Session objects are refreshed on every print, so each run uses the selection current at
    ''' click time.
    ''' </summary>
    Private Sub Print()
        _session = SessionHelper.GetFromSession
        _appSession = ApplicationHelper.GetFromApplication

        ' Prints need either a single class id or at least one entry in Turmas; with neither, a
        ' warning is shown and nothing else happens.
        If _session.Report.FK_Turma = 0 AndAlso _session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' The user entity, caller IP and view text (short name, a space, then long name) are fixed
        ' here, once per print, for all logs of this run.
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = String.Concat(Me.NomeReduzidoRelatorio, " ", Me.NomeExtensoRelatorio)

        ' The dialog offers the PDF/DOC/Excel choice, shifts and abbreviated names; its answer
        ' arrives in Imprime as a PrePrintDTO.
        PrePrint.Open(AddressOf Imprime, {PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.ComTurnos, PrePrint.Opcao.NomeAlunoAbreviado})
    End Sub

    ''' <summary>
    ''' The two steps are exclusive in effect: when Turmas is empty only FK_Turma is printed and the
    ''' loop does nothing, and when Turmas has entries FK_Turma is ignored.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        If _session.Report.Turmas.Count = 0 Then
            ImprimeMapaES007(_session.Report.FK_Turma, _
                                 data.Formato, _
                                 data.ComTurnos, _
                         data.NomeAbreviado)
        End If

        ' Pages are added in the dictionary's enumeration order, one per class key; the string
        ' values are not used.
        For Each keyvalue As KeyValuePair(Of Integer, String) In _session.Report.Turmas
            ImprimeMapaES007(keyvalue.Key, data.Formato, data.ComTurnos, data.NomeAbreviado)
        Next


        ' Publishing happens once, after every page has been added, so several classes end up in a
        ' single file.
        _pdf = PublishWithFileName(_send, data, Me.NomeReduzidoRelatorio)
    End Sub

#Region "Mapa ES007- Relação de Turma"

    ''' <summary>
    ''' Builds and appends one page for one class and logs access to the listed students; it reads
    ''' _session, _appSession, _ip, _vista and _entUtilizador, so Print must have set them.
    ''' </summary>
    Private Sub ImprimeMapaES007(ByVal pkTurma As Integer, formato As DownloadContentType, mostrarTurnos As Boolean, nomeAbreviado As Boolean)
        Dim ImpSecService As New InovarServices.EnsinoSecundario.ImpressoesService()
        Dim EscolaService As New InovarServices.GLOBAL_.EscolaService()
        Dim TurmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim TurmaServiceSec As New InovarServices.EnsinoSecundario.TurmaService
        Dim CurriculosService As New InovarServices.EnsinoBasico.CurriculosService

        '#Cod Novo
        Dim RelServiceS07 As New InovarServices.EnsinoSecundario.Impressao.S07
        Dim sTurmaService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim turmaBasicoDal As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
        ' The class's own secondary disciplines, looked up with the class year from the DAL Turma,
        ' come first in the list.
        Dim DALDTOsSecundario As List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario) = TurmaServiceSec.DaListaDisciplinasTurmaSecundario(pkTurma, turmaBasicoDal.Fk_Ano)

        Dim turmasSecAcumulaSec As List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario) = ImpSecService.DaListaDisciplinasEnsinoArticuladoDaTurma(pkTurma)
        ' Articulated-teaching disciplines are appended after them, so their header positions
        ' follow the regular ones; the same list object is then passed to Listar and used for the
        ' header.
        DALDTOsSecundario.AddRange(turmasSecAcumulaSec)

        Dim anoPauta As Integer = _session.AnoLectivo.Inteiro
        ' The DataTable is built from the same discipline list, so its Situacao1..N columns are
        ' expected to line up with header positions 1..N.
        Dim dt As DataTable = RelServiceS07.Listar(pkTurma, DALDTOsSecundario, anoPauta, _appSession.Config.NumPautaTurmaProcesso, _appSession.Config.OrdenarPautaAlfabeticamente, True, True, mostrarTurnos, nomeAbreviado)

        Dim turmasCursos As Dictionary(Of Integer, String()) = CurriculosService.DaIDNomeCursoPelasTurmas({pkTurma}.ToList)
        ' Element 1 of the array returned for this class becomes the Curso value; the lookup
        ' expects pkTurma to be a key in the result.
        Dim Curso As String = turmasCursos(pkTurma)(1)

        Dim DTDados As DTODirectorTurma = TurmaService.DaDadosDirectorTurma(pkTurma)

        ' Header data for the page comes from several services, each queried by pkTurma.
        Dim report As New Relatorios.Alunos.SEC007.Relatorio(New Relatorios.Alunos.SEC007.Construtor With {
             .IDRelatorio = Me.NomeReduzidoRelatorio _
            , .Escola = EscolaService.DaNomeEscolaPelaTurma(pkTurma) _
            , .AnoLetivo = _session.AnoLectivo.Texto _
            , .Turma = TurmaService.DaDesignacaoTurma(pkTurma) _
            , .Curso = Curso _
            , .DTNome = DTDados.Nome _
            , .Ano = TurmaService.DaNomeAnoTurma(pkTurma) _
            , .CursoEcoFinanciado = sTurmaService.CheckTurmaFinanciadaPOPH(pkTurma)})

        'adiciona cabeçalho das disciplinas
        Dim cabecalhoDisciplinas As New Dictionary(Of String, Object)
        Dim DisciplinasTurma As List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario) = DALDTOsSecundario
        ' N is the total after the articulated disciplines were appended, and both header loops
        ' run from 1 to N.
        Dim totalDiscPautaSec As Integer = DisciplinasTurma.Count

        '******************* ATENCAO
        'ERA UM CONDINAL E O CODIGO ERROU COMPLETAMENTE
        'NAO DEIXAR MALDITOS CODIGOS NO PROJECTO *******************
        For DisciplinaIndice As Integer = 1 To totalDiscPautaSec
            ' Header positions are 1-based while the list is 0-based, hence the minus one.
            Dim DisciplinaPauta As InovarServices.DALDTOs.DTODisciplinasTurmaSecundario = DisciplinasTurma(DisciplinaIndice - 1)

            '20141022 para os alunos mistos (do ensino articulado)
            Dim sufixoDisc As String = ""
            ' Only option groups 25, 26 and 43 add a suffix; any other group leaves it empty.
            Select Case DisciplinaPauta.FK_GrupoOpcaoDisciplinar
                Case 25
                    sufixoDisc = "1"

                Case 26
                    sufixoDisc = "2"

                Case 43
                    sufixoDisc = "3"

            End Select

            'entre os codigos abaixo as disciplinas de ingles, alemão.. etc tinha o numero no ID, esta atribuição removerá esta ocorrencia
            Dim IDDisciplina As String = DisciplinaPauta.Abreviatura
            ' Disciplines 13 to 16 get a fixed code in place of their abbreviation; all others
            ' keep Abreviatura.
            Select Case DisciplinaPauta.PK_Disciplina
                Case 13 'ingles
                    IDDisciplina = "ING"

                Case 14 'frances
                    IDDisciplina = "FRA"

                Case 15 'alemao
                    IDDisciplina = "ALE"

                Case 16 'espanhol
                    IDDisciplina = "ESP"
            End Select

            ' Example: position 3 with PK_Disciplina 14 and group 25 gives key
            ' "NomeDisc3DoCabecalho" with value "FRA1"; a discipline with abbreviation "MAT" and
            ' group 30 gives "MAT".
            cabecalhoDisciplinas("NomeDisc{0}DoCabecalho".FormatWith(DisciplinaIndice)) = String.Concat(IDDisciplina, sufixoDisc)
        Next

        '20141110
        Dim situacoesMatriculado As String() = {"X", "M"}

        'por cada disciplina na pauta
        'se aluno em situação de avaliação (apenas matriculado), incrementa campo AlunosMatriculadosDisc para o sufixo da disciplina
        For Each linha As DataRow In dt.Rows
            ' Each counter key is created with "0" only when the first row is processed, so an
            ' empty DataTable leaves no AlunosMatriculadosDisc keys at all.
            For DisciplinaIndice As Integer = 1 To totalDiscPautaSec
                If Not cabecalhoDisciplinas.ContainsKey("AlunosMatriculadosDisc" & DisciplinaIndice) Then
                    cabecalhoDisciplinas("AlunosMatriculadosDisc" & DisciplinaIndice) = "0"
                End If

                ' A row counts for position i when its Situacao i value is "X" or "M", read
                ' through Try with "" as fallback. Example: three rows with Situacao2 "M", "X" and
                ' "" give AlunosMatriculadosDisc2 = "2".
                If situacoesMatriculado.Contains(linha.Try("Situacao" & DisciplinaIndice, "")) Then
                    ' Counters are stored as strings, so each increment parses with CInt, adds one
                    ' and stores the result back with CStr.
                    cabecalhoDisciplinas("AlunosMatriculadosDisc" & DisciplinaIndice) = _
                        CStr(CInt(cabecalhoDisciplinas("AlunosMatriculadosDisc" & DisciplinaIndice)) + 1)
                End If
            Next
        Next

        Dim UtilS As New InovarServices.GLOBAL_.UtilService
        Dim cabecalhoDisciplinasTyped As New Relatorios.Alunos.SEC007.Formula.Nota
        ' The loose dictionary of header names and counts is copied into the typed header object
        ' the report expects.
        UtilS.SetValuesOfDictionaryTo(cabecalhoDisciplinas, cabecalhoDisciplinasTyped)

        ' The data source and header are set before SetToReport, and the page is added only after
        ' that.
        report.AddSource(dt)
        report.SetCabecalhoDaTabela(cabecalhoDisciplinasTyped)
        report.SetToReport()

        ' Each call appends a page in the chosen format; nothing is published here.
        Me.AddPage(report, formato, False)

        Dim idAlunosMatriculas As New List(Of IdsAlunoMatricula)
        For Each dr As DataRow In dt.Rows
            ' Rows that lack FK_Aluno or FK_Matricula fall back to 0 through Try.
            idAlunosMatriculas.Add(New IdsAlunoMatricula(dr.Try("FK_Aluno", 0), dr.Try("FK_Matricula", 0)))
        Next
        ' Logging happens per class, after its page has been added.
        Me.SaveRGPDLog(idAlunosMatriculas, _ip, "LandaRia", _vista, _entUtilizador)

        ' The table is disposed only after both the report and the log collection have used it.
        dt.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Does nothing for an empty list; otherwise it records the access with NEE and ASE marked as
    ''' the sensitive student fields.
    ''' </summary>
    Protected Sub SaveRGPDLog(idAlunoIdMatricula As List(Of IdsAlunoMatricula), ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        If idAlunoIdMatricula.HasItems Then
            Dim camposSensiveis As New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
            camposSensiveis(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno) = {"NEE", "ASE"}.ToList
            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(idAlunoIdMatricula, False, True, False, False, False, False, ip, "LandaRia", vista, entUtilizador, camposSensiveis)
        End If
    End Sub
End Class

''' <summary>
''' Same flow as S07, but the page uses the layout without ASE, no RGPD log is written, and each
''' method reads the session itself without relying on fields.
''' </summary>
Public Class S07a
    Inherits ButtonTelerik
    Implements IAmReportButton

    Dim _send As Boolean = True
    Dim _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The label uses the "S07A" code; NomeReduzidoRelatorio is derived from it in the same way
        ' as in S07.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S07A")
        Me.ButtonToolTip = "Relação de turma (Secundário)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each linha As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(linha) = False
            Next
            r(ReportDataNeeded.Turma) = True
            r(ReportDataNeeded.Turmas) = True
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Only validates the selection; nothing is stored, because Imprime and ImprimeMapaES007 read
    ''' the session again.
    ''' </summary>
    Private Sub Print()
        Dim session = SessionHelper.GetFromSession
        If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        PrePrint.Open(AddressOf Imprime, {PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.ComTurnos, PrePrint.Opcao.NomeAlunoAbreviado})
    End Sub

    ''' <summary>
    ''' The session is read again here, so a change made while the dialog was open is what gets
    ''' printed.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        Dim session = SessionHelper.GetFromSession

        ' Turmas takes precedence: when it has entries, FK_Turma is ignored.
        If session.Report.Turmas.Count > 0 Then
            For Each keyvalue As KeyValuePair(Of Integer, String) In session.Report.Turmas
                ImprimeMapaES007(keyvalue.Key, _
                                data.Formato, data.ComTurnos, data.NomeAbreviado)
            Next
        Else
            ImprimeMapaES007(session.Report.FK_Turma, _
                                 data.Formato, _
                                 data.ComTurnos, _
                         data.NomeAbreviado)
        End If
        ' One publish after all pages, as in S07.
        _pdf = PublishWithFileName(_send, data, Me.NomeReduzidoRelatorio)
    End Sub

#Region "Mapa ES007a"

    ''' <summary>
    ''' Builds the same discipline list, header and enrolled counts as S07's version, but renders
    ''' them with the SEC007_SemASE report.
    ''' </summary>
    Private Sub ImprimeMapaES007(ByVal pkTurma As Integer, formato As DownloadContentType, mostrarTurnos As Boolean, nomeAbreviado As Boolean)
        Dim ImpSecService As New InovarServices.EnsinoSecundario.ImpressoesService()
        Dim EscolaService As New InovarServices.GLOBAL_.EscolaService()
        Dim TurmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim TurmaServiceSec As New InovarServices.EnsinoSecundario.TurmaService
        Dim CurriculosService As New InovarServices.EnsinoBasico.CurriculosService
        Dim utilS As New InovarServices.GLOBAL_.UtilService
        Dim turmaBasicoDal As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
        Dim session = SessionHelper.GetFromSession
        Dim appSession = ApplicationHelper.GetFromApplication

        'Novas implementações
        Dim RelServiceS07A As New InovarServices.EnsinoSecundario.Impressao.S07A
        Dim sTurmaService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim DALDTOsSecundario As List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario) = TurmaServiceSec.DaListaDisciplinasTurmaSecundario(pkTurma, turmaBasicoDal.Fk_Ano)

        'Se a turma for lecionada no ES acosiado ao Ens Secundario
        Dim turmasSecAcumulaSec As List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario) = ImpSecService.DaListaDisciplinasEnsinoArticuladoDaTurma(pkTurma)
        ' Articulated-teaching disciplines are appended after the regular ones, which fixes their
        ' header positions and their Situacao column indexes.
        DALDTOsSecundario.AddRange(turmasSecAcumulaSec)

        Dim turmasCursos As Dictionary(Of Integer, String()) = CurriculosService.DaIDNomeCursoPelasTurmas({pkTurma}.ToList)
        ' Element 1 for this class is used as the course name; the class must be a key in the
        ' returned dictionary.
        Dim Curso As String = turmasCursos(pkTurma)(1)
        Dim pkNivelEnsino As Integer = CurriculosService.DaIDNivelEnsinoPelaTurma(pkTurma)

        Dim DTDados As DTODirectorTurma = (New InovarServices.EnsinoBasico.TurmaService).DaDadosDirectorTurma(pkTurma)

        'Obtem dados impresso/relatório 
        Dim dt As DataTable = RelServiceS07A.Listar(pkTurma, DALDTOsSecundario, _
                              session.AnoLectivo.Inteiro, appSession.Config.NumPautaTurmaProcesso, _
                              appSession.Config.OrdenarPautaAlfabeticamente, True, True, mostrarTurnos, nomeAbreviado)

        'Construtor contem detalhes para impressão do relatório 
        Dim report As New Relatorios.Alunos.SEC007_SemASE.Relatorio(New Relatorios.Alunos.SEC007.Construtor With {
             .IDRelatorio = Me.NomeReduzidoRelatorio _
            , .Escola = EscolaService.DaNomeEscolaPelaTurma(pkTurma) _
            , .AnoLetivo = session.AnoLectivo.Texto _
            , .Turma = TurmaService.DaDesignacaoTurma(pkTurma) _
            , .Curso = Curso _
            , .DTNome = DTDados.Nome _
            , .Ano = TurmaService.DaNomeAnoTurma(pkTurma) _
            , .CursoEcoFinanciado = sTurmaService.CheckTurmaFinanciadaPOPH(pkTurma)})

        'adiciona cabeçalho das disciplinas
        Dim cabecalhoDisciplinas As New Dictionary(Of String, Object)
        Dim DisciplinasTurmaS07A As List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario) = DALDTOsSecundario
        Dim totalDiscPautaSec As Integer = DisciplinasTurmaS07A.Count

        ' Builds NomeDisc{i}DoCabecalho for i from 1 to N with the same suffix and language-code
        ' rules as S07.
        For DisciplinaIndice As Integer = 1 To totalDiscPautaSec
            Dim DisciplinaPauta As InovarServices.DALDTOs.DTODisciplinasTurmaSecundario = DisciplinasTurmaS07A(DisciplinaIndice - 1)

            '20141022 para os alunos mistos (do ensino articulado)
            Dim sufixoDisc As String = ""
            Select Case DisciplinaPauta.FK_GrupoOpcaoDisciplinar
                Case 25
                    sufixoDisc = "1"
                Case 26
                    sufixoDisc = "2"
                Case 43
                    sufixoDisc = "3"
            End Select

            Dim IDDisciplina As String = DisciplinaPauta.Abreviatura
            Select Case DisciplinaPauta.PK_Disciplina
                Case 13 'ingles
                    IDDisciplina = "ING"

                Case 14 'frances
                    IDDisciplina = "FRA"

                Case 15 'alemao
                    IDDisciplina = "ALE"

                Case 16 'espanhol
                    IDDisciplina = "ESP"
            End Select

            ' Key and value follow the same pattern as in S07, e.g. "NomeDisc3DoCabecalho" =
            ' "FRA1".
            cabecalhoDisciplinas("NomeDisc{0}DoCabecalho".FormatWith(DisciplinaIndice)) = String.Concat(IDDisciplina, sufixoDisc)
        Next

        '20141110
        Dim situacoesMatriculado As String() = {"X", "M"}

        'por cada disciplina na pauta
        'se aluno em situação de avaliação (apenas matriculado), incrementa campo AlunosMatriculadosDisc para o sufixo da disciplina
        For Each linha As DataRow In dt.Rows
            ' Counters are created lazily per position, so with no rows the header has no count
            ' keys.
            For DisciplinaIndice As Integer = 1 To totalDiscPautaSec
                If Not cabecalhoDisciplinas.ContainsKey("AlunosMatriculadosDisc" & DisciplinaIndice) Then
                    cabecalhoDisciplinas("AlunosMatriculadosDisc" & DisciplinaIndice) = "0"
                End If

                ' Only "X" and "M" increase the count for a position; any other value, or the ""
                ' fallback, leaves it unchanged.
                If situacoesMatriculado.Contains(linha.Try("Situacao" & DisciplinaIndice, "")) Then
                    cabecalhoDisciplinas("AlunosMatriculadosDisc" & DisciplinaIndice) = _
                        CStr(CInt(cabecalhoDisciplinas("AlunosMatriculadosDisc" & DisciplinaIndice)) + 1)
                End If
            Next
        Next

        Dim cabecalhoDisciplinasTyped As New Relatorios.Alunos.SEC007.Formula.Nota
        ' The typed header is the same SEC007 Nota type used by S07, even though the report class
        ' differs.
        utilS.SetValuesOfDictionaryTo(cabecalhoDisciplinas, cabecalhoDisciplinasTyped)

        report.AddSource(dt)
        report.SetCabecalhoDaTabela(cabecalhoDisciplinasTyped)
        report.SetToReport()

        ' The page is appended without any RGPD logging, and dt is not disposed here.
        Me.AddPage(report, formato, False)
    End Sub

#End Region
End Class
