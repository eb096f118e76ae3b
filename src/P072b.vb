' Builds a per-student identification sheet with Crystal Reports for every student of the class
' selected in the session, and delivers the sheets as one merged PDF or as a zip of Word or Excel
' files. A click on the button, or the IAmReportButton.Print(send) call, runs the private Print,
' which checks the user and the class and then opens a format dialog. That dialog calls GeraMapa.
' GeraMapa logs the personal-data access once for the whole class, then calls Imprime for each
' student to get one exported stream. It then combines the streams and either sends the file to
' the browser or publishes it on the message bus. The fields _send and _Tipo are set before
' Imprime runs and steer the delivery and the export format, and _pdf keeps the last combined
' bytes for the PDF property.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD
Imports Telerik.Reporting.Processing

''' <summary>
''' Report button for the identification sheet (P072b). It serves both the interactive menu and
''' callers that use the IAmReportButton interface.
''' </summary>
Public Class P072b
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis

#Region "Campos Privados"

    ''' <summary>
    ''' Chooses how GeraMapa delivers the result: True sends the file to the user, False publishes
    ''' an ImprimeRelatorio message instead. It defaults to True and is only set to False for the
    ''' length of a Print(False) call.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the last combined output that GeraMapa produced. For DOC and XLS this is a zip
    ''' archive, and only for PDF is it a merged PDF.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Class service, used to get the student list of the class and the list of classes that
    ''' Imprime indexes.
    ''' </summary>
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    ''' <summary>
    ''' Enrolment service, used by Imprime to find the student's enrolment in the selected class and
    ''' the guardian data linked to it.
    ''' </summary>
    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService

#End Region 'Campos Privados

    ''' <summary>
    ''' The label comes from EscolaService, based on the menu name and the report code. The private
    ''' Print is registered as the click action, so a click behaves like Print(True).
    ''' </summary>
    Public Sub New(nomeMenu As String)

        NomeOriginalBotao = "P072b"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P072b")
        ButtonToolTip = "Ficha de identificação do aluno"
        SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Interface entry point. It sets _send for this run and then resets it to True, so that later
    ''' button clicks send the file again.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    ''' <summary>
    ''' Long report name, taken from the tooltip. SaveRGPD also uses it to build the log name of the
    ''' sheet.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Short report name, taken from the button text set in the constructor.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Maps every ReportDataNeeded value to False, so this report asks the caller for none of the
    ''' optional data. The loop reads the enum values as integers and uses each one as a dictionary
    ''' key.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each res As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(res) = False
            Next
            Return toReturn
        End Get
    End Property

    ''' <summary>
    ''' The report is offered only for the ProfissionalNivel2 teaching level.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.ProfissionalNivel2}
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing until a GeraMapa run has produced at least one stream.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Does nothing for users flagged E_INOVAR. When the session has no class (FK_Turma is 0), it
    ''' shows a warning instead of the dialog. Otherwise the format dialog gets GeraMapa as its
    ''' PodeImprimir callback, so all generation starts from that callback.
    ''' </summary>
    Private Sub Print()
        If Not SessionHelper.GetFromSession.User.E_INOVAR Then
            If SessionHelper.GetFromSession.Report.FK_Turma = 0 Then
                MyMsg.W("Não indicou a turma.", "Impressões")
            Else
                Dim FormTIPO As New JEscolherTipoRelatorioProfissional With {.PodeImprimir = AddressOf GeraMapa}
                FormTIPO.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Generates every sheet for the session's class in the format the dialog chose, combines them
    ''' and delivers the result.
    ''' </summary>
    Private Sub GeraMapa(Tipo As DownloadContentType)
        Me.Cursor = Cursors.WaitCursor
        ' Stored in a field because Imprime reads _Tipo to pick the export format. It must be set
        ' before the per-student loop.
        _Tipo = Tipo
        Dim iIDTurma As Integer = SessionHelper.GetFromSession.Report.FK_Turma
        ' Class list for the course of the selected class. When it is not empty, Imprime reads its
        ' entries 0, 1 and 2, so a non-empty list must hold at least three ids.
        Dim LT As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(iIDTurma, ApplicationHelper.GetFromApplication.Escola.ID)
        Dim LStreams As New List(Of System.IO.Stream)
#Region "RGPD"
        ' Students of the class, each with its student id and enrolment id. The same list drives
        ' both the RGPD log and the report loop.
        Dim DTOs As List(Of DTOListaAlunosDirectorTurma) = ServicoTurma.DaListaAlunosTurma(iIDTurma)
        ' The access is logged once, before any sheet is generated, and covers the distinct
        ' student ids. It is skipped when the class has no students.
        If DTOs.Count > 0 Then
            SaveRGPD(DTOs.Select(Function(x) x.FK_Aluno).Distinct.ToList)
        End If
#End Region 'RGPD
        For Each DTO As DTOListaAlunosDirectorTurma In DTOs
            ' Imprime returns Nothing when _Tipo is not DOC, PDF or XLS. Such students are left
            ' out instead of adding a null stream.
            Dim S As System.IO.Stream = Imprime(DTO.FK_Aluno, DTO.IDMatricula, iIDTurma, LT)
            If Not S Is Nothing Then LStreams.Add(S)
        Next
        ' The count is used as a Boolean: any non-zero count is True. With no streams, nothing is
        ' delivered and _pdf keeps its previous value.
        If LStreams.Count Then
            Select Case _Tipo
                Case DownloadContentType.DOC
                    ' Word output puts each student's stream into one zip, with the .doc extension
                    ' on each entry.
                    _pdf = Zip.CompressStreamsToByteArray(LStreams, ".doc")
                    ' The download name ends in .zip, while DOC is kept as the content type. With
                    ' _send False, the same bytes are published with base name and extension given
                    ' separately.
                    If _send Then SendFile(_pdf, "Ficha_Identificacao.zip", DownloadContentType.DOC) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Identificacao", ".zip", DownloadContentType.DOC))
                Case DownloadContentType.PDF
                    ' PDF output merges all student streams, in class-list order, into a single
                    ' PDF document.
                    _pdf = Utils.JuntarVariosPDFsNumSo(Me, LStreams, False)
                    If _send Then SendFile(_pdf, "Ficha_Identificacao.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Identificacao", ".pdf", DownloadContentType.PDF))
                Case DownloadContentType.XLS
                    ' Excel output is zipped like Word output, with the .xls extension on each
                    ' entry.
                    _pdf = Zip.CompressStreamsToByteArray(LStreams, ".xls")
                    If _send Then SendFile(_pdf, "Ficha_Identificacao.zip", DownloadContentType.XLS) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Identificacao", ".zip", DownloadContentType.XLS))
            End Select
        End If
        ' Restores the cursor that was set to wait at the start. This only happens when the method
        ' runs through to the end.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Format chosen in the dialog. GeraMapa and Imprime share it, and it keeps its value between
    ''' runs.
    ''' </summary>
    Private _Tipo As DownloadContentType

    ''' <summary>
    ''' Builds one student's sheet. It loads the student's identity record, turns lookup ids into
    ''' descriptions, fills the report's formula fields and exports the report in the _Tipo format.
    ''' It returns the exported stream, or Nothing for any other format.
    ''' </summary>
    Private Function Imprime(_IDAluno As Integer, IDMatricula As Integer, IDTurma As Integer, LT As List(Of Integer)) As System.IO.Stream
        ' Every text field starts as an empty string, so a field with no data is printed as an
        ' empty quoted value.
        Dim sDataN, sTurmaNumOrd1, sTurmaNumOrd2, sTurmaNumOrd3, sLinguaEstran1, sLinguaEstran2, sTemComputador,
            sTemInternet,
            sNomeEncEduc, sParentescoEncEduc, sTelefoneEncEduc, sEmailEncEduc, sNaturalidadeEncEduc, sNacionalidadeEncEduc,
            sNaturalidadePai, sNacionalidadePai, sProfissaoPai, sSituacaoEmpregoPai,
            sNaturalidadeMae, sNacionalidadeMae, sProfissaoMae, sSituacaoEmpregoMae,
            sCodigoPostal, sMoradaEncEduc, sCodigoPostalEncEduc, sFormacaoAcademicaEncEduc,
            sProfissaoEncEduc, sSituacaoEmpregoEncEduc As String
        sDataN = "" : sTurmaNumOrd1 = "" : sTurmaNumOrd2 = "" : sTurmaNumOrd3 = "" : sLinguaEstran1 = "" : sLinguaEstran2 = "" : sTemComputador = ""
        sTemInternet = "" : sNomeEncEduc = "" : sParentescoEncEduc = "" : sTelefoneEncEduc = "" : sEmailEncEduc = "" : sNaturalidadeEncEduc = "" : sNacionalidadeEncEduc = ""
        sNaturalidadePai = "" : sNacionalidadePai = "" : sProfissaoPai = "" : sSituacaoEmpregoPai = ""
        sNaturalidadeMae = "" : sNacionalidadeMae = "" : sProfissaoMae = "" : sSituacaoEmpregoMae = ""
        sCodigoPostal = "" : sMoradaEncEduc = "" : sCodigoPostalEncEduc = "" : sFormacaoAcademicaEncEduc = ""
        sProfissaoEncEduc = "" : sSituacaoEmpregoEncEduc = ""

        Dim ServicoDiversas As New InovarProfissionalDAL.DAL.UtilService
        ' The value of the other identity document, printed as NumeroIdentificacao.
        Dim sIDed As String = ""
        ' Despite its name, this holds the type of identity document, which DaTipoIdentificacao
        ' resolves and which is printed as TipoIdentificacao.
        Dim sNumDocIdent As String = ""

        ' The student record is loaded by id. Each optional column is read only after its HasValue
        ' flag or a DBNull check, so missing data leaves the field empty.
        Dim IdentAluno As New IdentAluno(_IDAluno)
        If IdentAluno.NascimentoHasValue Then sDataN = IdentAluno.Nascimento.ToShortDateString
        If IdentAluno.Id_TipoDocIdentHasValue Then sNumDocIdent = ServicoDiversas.DaTipoIdentificacao(IdentAluno.Id_TipoDocIdent, False)
        If IdentAluno.OutroDocIdent IsNot DBNull.Value Then sIDed = IdentAluno.OutroDocIdent
        Dim sValidadeBI As String = ""
        If IdentAluno.ValidadeDocIdentHasValue Then sValidadeBI = IdentAluno.ValidadeDocIdent.ToShortDateString
        Dim sNaturalidade As String = ""
        ' Birthplace is resolved through the same nationality lookup table as nationality, by
        ' country id.
        If IdentAluno.Id_NaturalidadePaisHasValue Then
            Dim oNacionalidade As New InovarDal.DALMISI.Nacionalidade_Misi(IdentAluno.Id_NaturalidadePais)
            sNaturalidade = oNacionalidade.Nacionalidade
        End If
        Dim sNacionalidade As String = ""
        If IdentAluno.Id_NacionalidadeHasValue Then
            Dim oNacionalidade As New InovarDal.DALMISI.Nacionalidade_Misi(IdentAluno.Id_Nacionalidade)
            sNacionalidade = oNacionalidade.Nacionalidade
        End If
        ' Parent nationality and birthplace lookups also check IsNew, so an id with no matching
        ' row leaves the field empty instead of reading a blank record.
        If IdentAluno.Id_Nacionalidade_PaiHasValue Then
            Dim oNacionalidade As New InovarDal.DALMISI.Nacionalidade_Misi(IdentAluno.Id_Nacionalidade_Pai)
            If Not oNacionalidade.IsNew Then
                sNacionalidadePai = oNacionalidade.Nacionalidade
            End If
        End If
        If IdentAluno.Id_Nacionalidade_MaeHasValue Then
            Dim oNacionalidade As New InovarDal.DALMISI.Nacionalidade_Misi(IdentAluno.Id_Nacionalidade_Mae)
            If Not oNacionalidade.IsNew Then
                sNacionalidadeMae = oNacionalidade.Nacionalidade
            End If
        End If
        If IdentAluno.Id_Naturalidade_PaiHasValue Then
            Dim oNacionalidade As New InovarDal.DALMISI.Nacionalidade_Misi(IdentAluno.Id_Naturalidade_Pai)
            If Not oNacionalidade.IsNew Then
                sNaturalidadePai = oNacionalidade.Nacionalidade
            End If
        End If
        If IdentAluno.Id_Naturalidade_MaeHasValue Then
            Dim oNacionalidade As New InovarDal.DALMISI.Nacionalidade_Misi(IdentAluno.Id_Naturalidade_Mae)
            If Not oNacionalidade.IsNew Then
                sNaturalidadeMae = oNacionalidade.Nacionalidade
            End If
        End If
        ' sFormAcadM is filled from the father's level code and printed as FormacaoAcademicaPai.
        ' sFormAcadP, further down, comes from the mother's code and is printed as
        ' FormacaoAcademicaMae.
        Dim sFormAcadM As String = ""
        If IdentAluno.Codigo_Nivel_PaiHasValue Then
            Dim oForm As New InovarDal.DALMISI.FormacaoAcademica_Misi(IdentAluno.Codigo_Nivel_Pai)
            sFormAcadM = oForm.FormacaoAcademica
        End If
        ' Profession takes two lookups: the profession row by the socio-professional code, then
        ' its profession class by Classe_Id. The class name is what gets printed, and it stays
        ' empty if either row is not found.
        If IdentAluno.Codigo_Socio_PaiHasValue Then
            Dim oProf As New InovarDal.DALMISI.Profissao_Misi(IdentAluno.Codigo_Socio_Pai)
            If Not oProf.IsNew Then
                Dim oClasse As New InovarProfissionalDAL.DAL.ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, oProf.Classe_Id)
                If Not oClasse.IsNew Then
                    sProfissaoPai = oClasse.Classe_Profissao
                End If
            End If
        End If
        ' Employment situation is looked up by id without an IsNew check.
        If IdentAluno.Id_SituacaoEmp_PaiHasValue Then
            Dim oSit As New InovarDal.DALMISI.SituacaoEmprego_Misi(IdentAluno.Id_SituacaoEmp_Pai)
            sSituacaoEmpregoPai = oSit.SituacaoEmp
        End If
        Dim sFormAcadP As String = ""
        If IdentAluno.Codigo_Nivel_MaeHasValue Then
            Dim oForm As New InovarDal.DALMISI.FormacaoAcademica_Misi(IdentAluno.Codigo_Nivel_Mae)
            sFormAcadP = oForm.FormacaoAcademica
        End If
        If IdentAluno.Codigo_Socio_MaeHasValue Then
            Dim oProf As New InovarDal.DALMISI.Profissao_Misi(IdentAluno.Codigo_Socio_Mae)
            If Not oProf.IsNew Then
                Dim oClasse As New InovarProfissionalDAL.DAL.ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, oProf.Classe_Id)
                If Not oClasse.IsNew Then
                    sProfissaoMae = oClasse.Classe_Profissao
                End If
            End If
        End If
        If IdentAluno.Id_SituacaoEmp_MaeHasValue Then
            Dim oSit As New InovarDal.DALMISI.SituacaoEmprego_Misi(IdentAluno.Id_SituacaoEmp_Mae)
            sSituacaoEmpregoMae = oSit.SituacaoEmp
        End If
        Dim sNIF As String = ""
        ' The tax number is printed as text only when the column has a value.
        If IdentAluno.NFiscalHasValue Then
            sNIF = CStr(IdentAluno.NFiscal)
        End If
        Dim sNISS As String = ""
        If IdentAluno.N_Benef IsNot DBNull.Value Then sNISS = IdentAluno.N_Benef
        Dim sServicoSocial As String = ""
        ' The health system name is printed only when the id exists and matches a stored row.
        If IdentAluno.Id_Servico_SocialHasValue Then
            Dim oSocial As New InovarDal.DALMISI.SistemaSaude(IdentAluno.Id_Servico_Social)
            If Not oSocial.IsNew Then
                sServicoSocial = oSocial.Nome
            End If
        End If
        ' The father's contact is his mobile. When that is DBNull, empty or only spaces, it falls
        ' back to TELEFONE2. For example, a blank Telemovel_Pai with TELEFONE2 holding a number
        ' prints that number.
        Dim sTelPai As String = ""
        If IdentAluno.Telemovel_Pai IsNot DBNull.Value Then sTelPai = IdentAluno.Telemovel_Pai
        If Trim(sTelPai) = "" Then
            If IdentAluno.TELEFONE2 IsNot DBNull.Value Then sTelPai = IdentAluno.TELEFONE2
        End If
        ' The mother's contact follows the same rule as the father's, with TELEFONE3 as the
        ' fallback.
        Dim sTelMae As String = ""
        If IdentAluno.Telemovel_Mae IsNot DBNull.Value Then sTelMae = IdentAluno.Telemovel_Mae
        If Trim(sTelMae) = "" Then
            If IdentAluno.TELEFONE3 IsNot DBNull.Value Then sTelMae = IdentAluno.TELEFONE3
        End If
        Dim sSubsidioAss As String = ""
        ' The allowance entity is described only when its code is greater than 1. Codes 0 and 1
        ' leave SegSocialOuADSE empty.
        If IdentAluno.SubsidioEntidadeHasValue AndAlso IdentAluno.SubsidioEntidade > 1 Then
            sSubsidioAss = (New InovarDal.DALMISI.TipoAbonoFamilium(IdentAluno.SubsidioEntidade)).Descricao
        End If
        Dim sNumSubs As String = ""
        If IdentAluno.SubsidioNumero IsNot DBNull.Value Then sNumSubs = IdentAluno.SubsidioNumero
        ' A null postal-code id is replaced by 0 before the lookup. The result is split on "#",
        ' and at least three parts are needed, because parts 0, 1 and 2 are joined as "p0-p1 p2".
        ' For example, "a#b#c" gives "a-b c".
        Dim sCodPosAluno() As String = Split(ServicoDiversas.DaDadosCodigoPostal(CInt(Utils.VerificaCampoNuloVemDaBaseDados(IdentAluno.Id_Codigo_Postal, 0))), "#")
        sCodigoPostal = sCodPosAluno(0)
        sCodigoPostal &= "-" & sCodPosAluno(1)
        sCodigoPostal &= " " & sCodPosAluno(2)
        Dim sDataProxVacina As String = ""
        If IdentAluno.DataProximaVacinaHasValue Then sDataProxVacina = IdentAluno.DataProximaVacina.ToShortDateString
        Dim sNEEAgreg As String = ""
        If IdentAluno.NElementosAgregadoHasValue Then sNEEAgreg = CStr(IdentAluno.NElementosAgregado)
        Dim sNecEducEspe As String = ""
        ' Special educational needs print "Sim" or "Não" when recorded, and stay empty when the
        ' column is null.
        If IdentAluno.Codigo_DeficienciaHasValue Then
            If IdentAluno.Codigo_Deficiencia Then
                sNecEducEspe = "Sim"
            Else
                sNecEducEspe = "Não"
            End If
        End If
        ' Fills the three year/class lines from the class list. An Fk_Ano of 14, 15 or 16 becomes
        ' "10º", "11º" or "12º" followed by the class name. For example, Fk_Ano 15 with class "A"
        ' and order number 7 gives "11º - A (nº 7)". Any other year leaves only the number suffix.
        If LT.Count Then
            Dim oTurma1 As New Turma(LT(0))
            If Not oTurma1.IsNew Then
                Select Case oTurma1.Fk_Ano
                    Case 14
                        sTurmaNumOrd1 = "10º - " & oTurma1.Designacao
                    Case 15
                        sTurmaNumOrd1 = "11º - " & oTurma1.Designacao
                    Case 16
                        sTurmaNumOrd1 = "12º - " & oTurma1.Designacao
                End Select
                ' The order number comes from the enrolment passed in by GeraMapa. That one
                ' enrolment supplies the suffix for all three lines.
                Dim oMat As New Matricula(IDMatricula)
                If Not oMat.IsNew AndAlso oMat.NumeroOrdemTurmaHasValue Then
                    sTurmaNumOrd1 &= " (nº " & CStr(oMat.NumeroOrdemTurma) & ")"
                End If
            End If
            Dim oTurma2 As New Turma(LT(1))
            If Not oTurma2.IsNew Then
                Select Case oTurma2.Fk_Ano
                    Case 14
                        sTurmaNumOrd2 = "10º - " & oTurma2.Designacao
                    Case 15
                        sTurmaNumOrd2 = "11º - " & oTurma2.Designacao
                    Case 16
                        sTurmaNumOrd2 = "12º - " & oTurma2.Designacao
                End Select
                Dim oMat As New Matricula(IDMatricula)
                If Not oMat.IsNew AndAlso oMat.NumeroOrdemTurmaHasValue Then
                    sTurmaNumOrd2 &= " (nº " & CStr(oMat.NumeroOrdemTurma) & ")"
                End If
            End If
            Dim oTurma3 As New Turma(LT(2))
            If Not oTurma3.IsNew Then
                Select Case oTurma3.Fk_Ano
                    Case 14
                        sTurmaNumOrd3 = "10º - " & oTurma3.Designacao
                    Case 15
                        sTurmaNumOrd3 = "11º - " & oTurma3.Designacao
                    Case 16
                        sTurmaNumOrd3 = "12º - " & oTurma3.Designacao
                End Select
                Dim oMat As New Matricula(IDMatricula)
                If Not oMat.IsNew AndAlso oMat.NumeroOrdemTurmaHasValue Then
                    sTurmaNumOrd3 &= " (nº " & CStr(oMat.NumeroOrdemTurma) & ")"
                End If
            End If
        End If

        Dim sEscalao As String = ""
        ' The parameter is replaced by this student's enrolment in the selected class. The
        ' allowance step, the guardian data and the computer and internet answers all come from
        ' that enrolment. A result of 0 counts as False, so those fields stay empty.
        IDMatricula = ServicoMatricula.DaIDMatriculaAluno(_IDAluno, IDTurma, "")
        If IDMatricula Then
            Dim oMat As New Matricula(IDMatricula)
            ' The allowance step is printed with any "POP" text replaced by "POC".
            If Not oMat.IsNew AndAlso oMat.EscalaoAse IsNot DBNull.Value Then sEscalao = Replace(oMat.EscalaoAse, "POP", "POC")
            If oMat.EncarregadoEducacaoHasValue Then
                ' The guardian data is a list read by position: 0 kinship id, 1 name, 2 address, 4
                ' to 6 postal parts, 8 phone, 10 email, 12 nationality id, 13 birthplace id, 17
                ' education id, 18 profession id, 19 employment id. A non-empty list therefore
                ' needs at least 20 entries.
                Dim aDadosEE As List(Of String) = ServicoMatricula.DaDadosEncarregadoEducacao(oMat.EncarregadoEducacao)
                If aDadosEE.Count Then
                    Dim oParente As New InovarDal.DALMISI.Parentesco_Misi(CInt(aDadosEE(0)))
                    If Not oParente.IsNew Then
                        sParentescoEncEduc = oParente.Parentesco
                    End If
                    sNomeEncEduc = aDadosEE(1)
                    sTelefoneEncEduc = aDadosEE(8) 'O telefone é para aparecer, e não o telemóvel
                    sEmailEncEduc = aDadosEE(10)
                    sMoradaEncEduc = aDadosEE(2)
                    ' The three postal-code parts are joined with spaces, unlike the student's
                    ' "p0-p1 p2" format.
                    sCodigoPostalEncEduc = aDadosEE(4) & " " & aDadosEE(5) & " " & aDadosEE(6)
                    ' The ids are converted with CInt, and 0 counts as "no value", so the lookup
                    ' is skipped and the field stays empty.
                    If CInt(aDadosEE(13)) Then
                        Dim oNacionalidade As New InovarDal.DALMISI.Nacionalidade_Misi(CInt(aDadosEE(13)))
                        If Not oNacionalidade.IsNew Then
                            sNaturalidadeEncEduc = oNacionalidade.Nacionalidade
                        End If
                    End If
                    If CInt(aDadosEE(12)) Then
                        Dim oNacionalidade As New InovarDal.DALMISI.Nacionalidade_Misi(CInt(aDadosEE(12)))
                        If Not oNacionalidade.IsNew Then
                            sNacionalidadeEncEduc = oNacionalidade.Nacionalidade
                        End If
                    End If
                    If CInt(aDadosEE(17)) Then
                        Dim oForm As New InovarDal.DALMISI.FormacaoAcademica_Misi(CInt(aDadosEE(17)))
                        sFormacaoAcademicaEncEduc = oForm.FormacaoAcademica
                    End If
                    ' The guardian's profession uses the same two-step lookup as the parents':
                    ' profession row first, then its class name.
                    If CInt(aDadosEE(18)) Then
                        Dim oProf As New InovarDal.DALMISI.Profissao_Misi(CInt(aDadosEE(18)))
                        If Not oProf.IsNew Then
                            Dim oClasse As New InovarProfissionalDAL.DAL.ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, oProf.Classe_Id)
                            If Not oClasse.IsNew Then
                                sProfissaoEncEduc = oClasse.Classe_Profissao
                            End If
                        End If
                    End If
                    If CInt(aDadosEE(19)) Then
                        Dim oSit As New InovarDal.DALMISI.SituacaoEmprego_Misi(CInt(aDadosEE(19)))
                        sSituacaoEmpregoEncEduc = oSit.SituacaoEmp
                    End If
                End If
            End If
            ' Computer and internet access come from the enrolment, not the student record, and
            ' print "Sim" or "Não" only when set.
            If oMat.TemComputadorHasValue Then
                If oMat.TemComputador Then
                    sTemComputador = "Sim"
                Else
                    sTemComputador = "Não"
                End If
            End If
            If oMat.TemInternetHasValue Then
                If oMat.TemInternet Then
                    sTemInternet = "Sim"
                Else
                    sTemInternet = "Não"
                End If
            End If
        End If
        ' Data source for the main report: one Foto column of bytes and a single row with the
        ' student's picture.
        Dim table As New DataTable
        table.Columns.Add("Foto", GetType(Byte()))

        ' The image is loaded by its Fk_Aluno column, using the student id.
        Dim imgAImprimir As New InovarProfissionalDAL.DALIMAGENS.Imagem(DALIMAGENS.Imagem.Fk_AlunoColumn.ColumnName, _IDAluno)
        table.Rows.Add(imgAImprimir.ImagemX)
        ' Marks the row as unchanged before the table is bound to the report.
        table.AcceptChanges()

        Dim sr As System.IO.Stream = Nothing
        ' The report is disposed when the Using block ends. The exported stream is kept and
        ' returned after that.
        Using rptdocP072_Ficha_Identificacao_Aluno As New P072_Ficha_Identificacao_Aluno()
            ' Table 0 of the main report gets the photo. Both subreports get the school's logo
            ' table.
            rptdocP072_Ficha_Identificacao_Aluno.Database.Tables(0).SetDataSource(table)
            rptdocP072_Ficha_Identificacao_Aluno.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            rptdocP072_Ficha_Identificacao_Aluno.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Each text value is wrapped in single quotes, so the formula evaluates to a string
            ' literal. Most free-text values pass through UtilsProfissional.FazTexto first.
            rptdocP072_Ficha_Identificacao_Aluno.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(IdentAluno.Nome) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NumProcesso").Text = "'" & IdentAluno.NumeroProcesso & "'"
            ' A trimmed "F" prints "Feminino". Any other value, including a blank, prints
            ' "Masculino".
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("Sexo").Text = "'" & If(Trim(IdentAluno.Sexo) = "F", "Feminino", "Masculino") & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("DataNascimento").Text = "'" & sDataN & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("AnoTurmaNumOrdem_1").Text = "'" & UtilsProfissional.FazTexto(sTurmaNumOrd1) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("AnoTurmaNumOrdem_2").Text = "'" & UtilsProfissional.FazTexto(sTurmaNumOrd2) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("AnoTurmaNumOrdem_3").Text = "'" & UtilsProfissional.FazTexto(sTurmaNumOrd3) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("TelefoneAluno").Text = "'" & IdentAluno.TELEFONE1 & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("TelemovelAluno").Text = "'" & IdentAluno.Telemovel & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("EmailAluno").Text = "'" & UtilsProfissional.FazTexto(IdentAluno.Email) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("Validade_BI").Text = "'" & sValidadeBI & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NumCedula").Text = "'" & IdentAluno.Cedula & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NumPassaporte").Text = "'" & IdentAluno.Passaporte & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("Naturalidade").Text = "'" & UtilsProfissional.FazTexto(sNaturalidade) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("Nacionalidade").Text = "'" & UtilsProfissional.FazTexto(sNacionalidade) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NumFiscal_Aluno").Text = "'" & sNIF & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NIB").Text = "'" & IdentAluno.Nib & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NumBeneficiario").Text = "'" & sNISS & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("SistemaSaude").Text = "'" & UtilsProfissional.FazTexto(sServicoSocial) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("ValidadeVacina").Text = "'" & sDataProxVacina & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("MoradaAluno").Text = "'" & UtilsProfissional.FazTexto(IdentAluno.Residencia) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("CodigoPostal").Text = "'" & UtilsProfissional.FazTexto(sCodigoPostal) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("EscalaoSubsidio").Text = "'" & sEscalao & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NumElementosAgregadoFamiliar").Text = "'" & sNEEAgreg & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NecessidadesEducativasEspeciais").Text = "'" & sNecEducEspe & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("LinguaEstrangeira_1").Text = "'" & sLinguaEstran1 & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("LinguaEstrangeira_2").Text = "'" & sLinguaEstran2 & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("TemComputador").Text = "'" & sTemComputador & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("TemInternet").Text = "'" & sTemInternet & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NomePai").Text = "'" & UtilsProfissional.FazTexto(IdentAluno.Pai) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NaturalidadePai").Text = "'" & UtilsProfissional.FazTexto(sNaturalidadePai) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NacionalidadePai").Text = "'" & UtilsProfissional.FazTexto(sNacionalidadePai) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("ContactoPai").Text = "'" & sTelPai & "'"
            ' The father's academic level, taken from sFormAcadM.
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("FormacaoAcademicaPai").Text = "'" & sFormAcadM & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("ProfissaoPai").Text = "'" & sProfissaoPai & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("SituacaoEmpregoPai").Text = "'" & sSituacaoEmpregoPai & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NomeMae").Text = "'" & UtilsProfissional.FazTexto(IdentAluno.Mae) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NaturalidadeMae").Text = "'" & UtilsProfissional.FazTexto(sNaturalidadeMae) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NacionalidadeMae").Text = "'" & UtilsProfissional.FazTexto(sNacionalidadeMae) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("ContactoMae").Text = "'" & sTelMae & "'"
            ' The mother's academic level, taken from sFormAcadP.
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("FormacaoAcademicaMae").Text = "'" & sFormAcadP & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("ProfissaoMae").Text = "'" & sProfissaoMae & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("SituacaoEmpregoMae").Text = "'" & sSituacaoEmpregoMae & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("ParentescoEE").Text = "'" & sParentescoEncEduc & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NomeEE").Text = "'" & UtilsProfissional.FazTexto(sNomeEncEduc) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NaturalidadeEE").Text = "'" & UtilsProfissional.FazTexto(sNaturalidadeEncEduc) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NacionalidadeEE").Text = "'" & UtilsProfissional.FazTexto(sNacionalidadeEncEduc) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("ContactoEE").Text = "'" & sTelefoneEncEduc & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("EmailEE").Text = "'" & UtilsProfissional.FazTexto(sEmailEncEduc) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("MoradaEE").Text = "'" & UtilsProfissional.FazTexto(sMoradaEncEduc) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("CodigoPostalEE").Text = "'" & UtilsProfissional.FazTexto(sCodigoPostalEncEduc) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("FormacaoAcademicaEE").Text = "'" & sFormacaoAcademicaEncEduc & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("ProfissaoEE").Text = "'" & sProfissaoEncEduc & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("SituacaoEmpregoEE").Text = "'" & sSituacaoEmpregoEncEduc & "'"

            ' The allowance entity description and number fill the social security or ADSE fields.
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("SegSocialOuADSE").Text = "'" & sSubsidioAss & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NumSegSocialOuADSE").Text = "'" & sNumSubs & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("TipoIdentificacao").Text = "'" & sNumDocIdent & "'"
            rptdocP072_Ficha_Identificacao_Aluno.DataDefinition.FormulaFields("NumeroIdentificacao").Text = "'" & sIDed & "'"

            ' Subreport 1 is the footer: model label, licensed school, company name and whether
            ' the licence is shown.
            rptdocP072_Ficha_Identificacao_Aluno.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P072'"
            rptdocP072_Ficha_Identificacao_Aluno.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            rptdocP072_Ficha_Identificacao_Aluno.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' This value is not wrapped in quotes, so the formula gets the Boolean's text form
            ' ("True" or "False") as an expression.
            rptdocP072_Ficha_Identificacao_Aluno.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios) & ""

            ' The export format follows _Tipo. For any other value sr stays Nothing, and GeraMapa
            ' drops it.
            Select Case _Tipo
                Case DownloadContentType.DOC
                    sr = rptdocP072_Ficha_Identificacao_Aluno.ExportToStream(ExportFormatType.WordForWindows)
                Case DownloadContentType.PDF
                    sr = rptdocP072_Ficha_Identificacao_Aluno.ExportToStream(ExportFormatType.PortableDocFormat)
                Case DownloadContentType.XLS
                    sr = rptdocP072_Ficha_Identificacao_Aluno.ExportToStream(ExportFormatType.Excel)
            End Select
            ' The report is closed before disposal, once the export has produced its stream.
            rptdocP072_Ficha_Identificacao_Aluno.Close()
        End Using
        Return sr
    End Function

#Region "RGPD"

    ''' <summary>
    ''' Writes one RGPD log entry that covers every student in the list and every personal-data
    ''' field shown on the sheet. The entry also records the caller's IP and the user who ran the
    ''' report.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
        ' Field labels recorded in the log. They follow the personal-data fields that Imprime
        ' fills, and should be kept in step with them.
        Dim LCampos = ({"Nome", "Sexo", "Data Nascimento",
                        "Fotografia", "Número Processo", "Passaporte", "Cédula",
                        "Telefone", "Telemóvel", "Email",
                        "Tipo Identificação", "Número Identificação", "Validade Identificação",
                        "NIF", "NIB", "NISS",
                        "Sistema Saúde", "Número Sistema Saúde", "Validade Vacinas",
                        "Naturalidade", "Nacionalidade", "Morada", "Código Postal",
                        "Escalão Abono", "Nº Elementos Agregado Familiar", "NEE",
                        "Tem Computador", "Tem Internet",
                        "Nome (Pai)", "Naturalidade (Pai)", "Nacionalidade (Pai)", "Contacto (Pai)",
                        "Formação Académica (Pai)", "Profissão (Pai)", "Situação Emprego (Pai)",
                        "Nome (Mãe)", "Naturalidade (Mãe)", "Nacionalidade (Mãe)", "Contacto (Mãe)",
                        "Formação Académica (Mãe)", "Profissão (Mãe)", "Situação Emprego (Mãe)",
                        "Nome (EE)", "Parentesco (EE)", "Email (EE)", "Morada (EE)", "Código Postal (EE)",
                        "Naturalidade (EE)", "Nacionalidade (EE)", "Contacto (EE)",
                        "Formação Académica (EE)", "Profissão (EE)", "Situação Emprego (EE)"}).ToList

        ' The IP is read from this button's context, and the student ids are turned into the
        ' entities the log refers to.
        Dim IP = General.GetCallerIP(Me)
        Dim LEnt = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim LLogs As New List(Of RGPD_Log)
        ' The sheet is named as the button text and the tooltip joined by a hyphen.
        Dim nomeFicha = $"{NomeReduzidoRelatorio}-{NomeExtensoRelatorio}"
        Dim LogEntidadeExecutante = RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)
        LLogs.Add(RGPD_Helper.BuildLog(IP, nomeFicha, LEnt, LCampos, LogEntidadeExecutante))
        ' The single built log is saved through RGPD_Helper.SaveRGPDLogsAsParallel.
        If LLogs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LLogs)
    End Sub

#End Region 'RGPD

End Class
