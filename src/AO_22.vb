' Builds an individual student record sheet as a PDF, as a report button for basic education that
' implements IAmReportButton on a Telerik button. A click or a call to Print(send) reaches the
' private Print, which reads the selected student key from the session and, if one is set, runs
' ImprimeMapa063. That method loads the student record and turns coded fields (nationality,
' schooling, profession, employment, health system, guardian) into descriptions through lookup
' objects. It then works out the current class and the other enrolments of the session school
' year, fills an AN22.Construtor, attaches the photo and publishes. The _send flag and the _pdf
' bytes are the state shared between the entry points, Publish and the PDF property.
Imports System.Data.SqlClient
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques.ImageResources
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarDal
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Reporting
Imports Relatorios.Alunos
Imports InovarMais.Core.Scripts

Public Class AO_22
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to Publish. It starts as True and is overwritten only by Print(send), so a call with
    ''' False also affects later plain clicks.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by the last Publish call and is exposed through PDF. It is Nothing
    ''' until a report has been produced.
    ''' </summary>
    Dim _pdf As Byte()
    Dim _Tipo As DownloadContentType
    Dim _Extensao As String

    Public Property HasObservacoes As Boolean

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Derived from the runtime type name and the button text by the same helper the
            ' constructor uses for ButtonText.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Sets the send flag before running the click handler, so the publish step inside it sees the
    ''' caller's choice.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPrint_Click()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasico}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim returnValue As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Starts every ReportDataNeeded value at False so the dictionary has a key for each
            ' one, then marks only class and student as required.
            For Each level As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                returnValue(level) = False
            Next

            returnValue(ReportDataNeeded.Turma) = True
            returnValue(ReportDataNeeded.Aluno) = True
            Return returnValue
        End Get
    End Property

    Sub New()

        ' Text built from the type name and the fixed code "AO22". The same text later becomes the
        ' report's IDRelatorio.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "AO22")
        Me.ButtonToolTip = "Ficha invdividual do aluno"
        ' Registers the click handler, so a press goes through btPrint_Click and then the private
        ' Print.
        SetActionToPrintClick(AddressOf Me.btPrint_Click)
    End Sub

    ''' <summary>
    ''' Overridable, so a derived button can change what a click does. By default it runs the
    ''' private Print.
    ''' </summary>
    Public Overridable Sub btPrint_Click()
        Print()
    End Sub

    Private Sub Print()
        Dim session As SessionHelper = SessionHelper.GetFromSession
        ' A student key of 0 means no student is selected. The user gets a warning, nothing is
        ' published, and _pdf keeps its previous value.
        If session.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
        Else
            ImprimeMapa063(session.Report.FK_Aluno)
        End If
    End Sub

    Private Sub ImprimeMapa063(pkAluno As Integer)
        Dim utilTurma As New UtilService
        Dim utils As New UtilService
        Dim AlunoService As New AlunoService
        Dim EscolaService As New EscolaService
        Dim TurmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim _Application As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim session As SessionHelper = SessionHelper.GetFromSession
        Dim _EntVwModProfAlunoCaract As New DTOReport
        Dim _MatriculaService As New InovarServices.EnsinoBasico.MatriculaService

        ' Every student-level field below is read from this single record for the given key.
        Dim alu As New DALIDENT.IdentAluno(pkAluno)


#Region " Get Fields "

        ' Defaults used when a field or lookup has no value. Sex falls back to "Feminino" and is
        ' switched only for "M" further down, and the special needs answer starts as "Não".
        Dim sSexo As String = "Feminino"
        Dim sArquivoID As String = ""
        Dim sNacionalidade As String = ""
        Dim sNaturalidade As String = ""
        Dim sNaturalidadePai As String = ""
        Dim sNaturalidadeMae As String = ""
        Dim sFormacaoAcademicaPai As String = ""
        Dim sFormacaoAcademicaMae As String = ""
        Dim sProfisaoPai As String = ""
        Dim sProfisaoMae As String = ""
        Dim sSituacoProfissionalPai As String = ""
        Dim sSituacoProfissionalMae As String = ""
        Dim sNacionalidadePai As String = ""
        Dim sNacionalidadeMae As String = ""
        Dim sGrupoRISCO As String = "Não"
        Dim sDataValidadeBi = ""

        ' The validity date is formatted as zero-padded day/month/year only when present;
        ' otherwise it stays empty.
        If alu.ValidadeDocIdentHasValue Then sDataValidadeBi = alu.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded

        ' Each block below follows the same rule: the coded id is looked up only when it has a
        ' value, and the description is copied only when the lookup's IsNew is false. A missing or
        ' unknown code therefore leaves the string empty.
        If alu.Id_NaturalidadePaisHasValue Then
            Dim nac As New DALMISI.Nacionalidade_Misi(alu.Id_NaturalidadePais)
            If Not nac.IsNew Then
                sNaturalidade = nac.Nacionalidade
            End If
        End If
        If alu.Id_NacionalidadeHasValue Then
            Dim nac As New DALMISI.Nacionalidade_Misi(alu.Id_Nacionalidade)
            If Not nac.IsNew Then
                sNacionalidade = nac.Nacionalidade
            End If
        End If
        If alu.Id_Naturalidade_PaiHasValue Then
            Dim nac As New DALMISI.Nacionalidade_Misi(alu.Id_Naturalidade_Pai)
            If Not nac.IsNew Then
                sNaturalidadePai = nac.Nacionalidade
            End If
        End If
        If alu.Id_Nacionalidade_PaiHasValue Then
            Dim nac As New DALMISI.Nacionalidade_Misi(alu.Id_Nacionalidade_Pai)
            If Not nac.IsNew Then
                sNacionalidadePai = nac.Nacionalidade
            End If
        End If
        If alu.Codigo_Nivel_PaiHasValue Then
            Dim nac As New DALMISI.FormacaoAcademica_Misi(alu.Codigo_Nivel_Pai)
            If Not nac.IsNew Then
                sFormacaoAcademicaPai = nac.FormacaoAcademica
            End If
        End If
        If alu.Codigo_Socio_PaiHasValue Then
            Dim nac As New DALMISI.Profissao_Misi(alu.Codigo_Socio_Pai)
            If Not nac.IsNew Then
                sProfisaoPai = nac.Profissao
            End If
        End If
        If alu.Id_SituacaoEmp_PaiHasValue Then
            Dim nac As New DALMISI.SituacaoEmprego_Misi(alu.Id_SituacaoEmp_Pai)
            If Not nac.IsNew Then
                sSituacoProfissionalPai = nac.SituacaoEmp
            End If
        End If
        If alu.Id_Naturalidade_MaeHasValue Then
            Dim nac As New DALMISI.Nacionalidade_Misi(alu.Id_Naturalidade_Mae)
            If Not nac.IsNew Then
                sNaturalidadeMae = nac.Nacionalidade
            End If
        End If
        If alu.Id_Nacionalidade_MaeHasValue Then
            Dim nac As New DALMISI.Nacionalidade_Misi(alu.Id_Nacionalidade_Mae)
            If Not nac.IsNew Then
                sNacionalidadeMae = nac.Nacionalidade
            End If
        End If
        If alu.Codigo_Nivel_MaeHasValue Then
            Dim nac As New DALMISI.FormacaoAcademica_Misi(alu.Codigo_Nivel_Mae)
            If Not nac.IsNew Then
                sFormacaoAcademicaMae = nac.FormacaoAcademica
            End If
        End If
        If alu.Codigo_Socio_MaeHasValue Then
            Dim nac As New DALMISI.Profissao_Misi(alu.Codigo_Socio_Mae)
            If Not nac.IsNew Then
                sProfisaoMae = nac.Profissao
            End If
        End If
        If alu.Id_SituacaoEmp_MaeHasValue Then
            Dim nac As New DALMISI.SituacaoEmprego_Misi(alu.Id_SituacaoEmp_Mae)
            If Not nac.IsNew Then
                sSituacoProfissionalMae = nac.SituacaoEmp
            End If
        End If

        ' Any value other than "M", including an empty one, keeps "Feminino".
        If alu.Sexo = "M" Then sSexo = "Masculino"


        Dim sDocTipoIdentificativo As String = "" '(S/N)
        Dim sDocIdent As String = "" '(S/N)
        Dim sBiData As String = ""

        ' A non-empty alternative identity document takes precedence over the Bi field, and its
        ' type name comes from the document type id.
        If utils.TryGetValue(Of String)(alu.OutroDocIdent, "") <> "" Then
            sDocIdent = alu.OutroDocIdent
            Dim pdoc As New DALENSINOBASICO.Z_TipoIdentificacao(alu.Id_TipoDocIdent)

            sDocTipoIdentificativo = pdoc.Designacao
        ElseIf alu.BiHasValue Then
            sDocIdent = alu.Bi
            utils.DaTipoIdentificacao(1, True)
        End If
        ' The issue date is taken as it stands from the record, with no formatting, unlike the
        ' validity date.
        If alu.Data_BiHasValue Then sBiData = alu.Data_Bi

        If alu.Id_ArquivoHasValue Then
            Dim ad As New DALMISI.ArquivoIdentificacao(alu.Id_Arquivo)
            If Not ad.IsNew Then
                sArquivoID = ad.Descr
            End If
        End If

        Dim sCedula As String = utils.TryGetValue(Of String)(alu.Cedula, "")
        Dim sPassaporte As String = utils.TryGetValue(Of String)(alu.Passaporte, "")
        Dim sNFiscal As String = utils.TryGetValue(Of String)(alu.NFiscal, "")
        Dim sNBeneficiario As String = utils.TryGetValue(Of String)(alu.N_Benef, "")
        Dim sServicoSocial As String = "" '(S/N)
        If alu.Id_Servico_SocialHasValue Then
            Dim ad As New DALMISI.SistemaSaude(alu.Id_Servico_Social)
            If Not ad.IsNew Then
                sServicoSocial = ad.Nome

            End If

        End If
        Dim nfiscalpai As String = utils.TryGetValue(Of String)(alu.NFiscalPAI, "")
        ' Both numbers are always joined, so a missing one leaves a dangling separator: mobile
        ' "912" with no landline gives "912 / ".
        Dim telefonePai As String = String.Join(" / ", {utils.TryGetValue(Of String)(alu.Telemovel_Pai, ""), utils.TryGetValue(Of String)(alu.TELEFONE2, "")})

        Dim nfiscalmae As String = utils.TryGetValue(Of String)(alu.NFiscalMAE, "")
        Dim TelefoneMae As String = String.Join(" / ", {utils.TryGetValue(Of String)(alu.Telemovel_Mae, ""), utils.TryGetValue(Of String)(alu.TELEFONE3, "")})
        Dim sNREAF As String = utils.TryGetValue(Of String)(alu.NElementosAgregado, "")

#End Region
        ' Each entry is a "#"-separated string whose parts the loop reads as year, class, class
        ' key and number.
        Dim ListaTurmaAnoAluno As List(Of String) = AlunoService.DaAnoTurmaAluno(pkAluno, SessionHelper.GetFromSession.AnoLectivo.Inteiro)
        Dim nTurmaNumero1 As String = ""
        Dim sT As String = ""
        Dim sNumero As Integer = 0
        Dim FK_Turma As Integer = 0
        Dim counter As Integer
        ' Years and classes build up as " / "-joined lists, while the class key and number are
        ' overwritten, so only the last entry's values survive. Example: "7#A#12#5" then
        ' "8#B#15#3" gives "7 / 8", "A / B", key 15 and number 3. An empty list leaves the key at
        ' 0.
        For counter = 0 To ListaTurmaAnoAluno.Count - 1
            Dim dr As String() = Split(ListaTurmaAnoAluno(counter), "#")
            If Trim(nTurmaNumero1) = "" Then
                nTurmaNumero1 = dr(0)
            Else
                nTurmaNumero1 = nTurmaNumero1 + " / " + dr(0)
            End If
            If Trim(sT) = "" Then
                sT = dr(1)
            Else
                sT = sT + " / " + dr(1)
            End If
            ' The string parts are converted implicitly to Integer, so a non-numeric part throws
            ' here.
            FK_Turma = dr(2)
            sNumero = dr(3)
        Next
        ' The enrolment is looked up for the last class key found above. That enrolment supplies
        ' the special needs, computer, internet, subsidy and guardian data.
        Dim idMatricula As Integer = _MatriculaService.DaIDMatriculaAluno(pkAluno, FK_Turma)

        Dim EscalaoAse As String = ""
        Dim sInfo As String = ""
        Dim sGrauParentesco As String = ""
        Dim GeogIDEE As Integer = 0
        Dim sNomEE As String = ""
        Dim sNaturalidadeEE As String = ""
        Dim sNacionalidadeEE As String = ""
        Dim sFormacaoAcademicaEE As String = ""
        Dim sProfissaoPai As String = ""
        Dim sSituacaoEmpregoEE As String = ""
        Dim sTemComputador As String = "Não"
        Dim sTemInternet As String = "Não"
        Dim sContatoEE As String = ""
        Dim sEmail As String = ""
        Dim sMoradaEE As String = ""
        Dim sLocalidade As String = ""
        Dim AnoCurso As String = ""
        ' The object is built before the key check, but its fields are read only inside the guard
        ' for a positive key.
        Dim m As New DALENSINOBASICO.Matricula(idMatricula)
        If idMatricula > 0 Then
            If Not m.IsNew Then
                ' The subsidy tier column can hold DBNull, so it is copied only when a real value
                ' is present.
                If CObj(m.EscalaoAse) IsNot DBNull.Value Then

                    EscalaoAse = m.EscalaoAse
                End If
            End If
            ' Each yes/no answer becomes "Sim" only when the column has a value and that value is
            ' true. A missing value reads as "Não".
            If m.AlunoComNEEHasValue AndAlso m.AlunoComNEE Then
                sGrupoRISCO = "Sim"
            End If
            If m.TemComputadorHasValue AndAlso m.TemComputador Then
                sTemComputador = "Sim"
            End If
            If m.TemInternetHasValue AndAlso m.TemInternet Then
                sTemInternet = "Sim"
            End If
            ' Guardian data comes from a separate DTO keyed by the enrolment's guardian id.
            ' Without one, every guardian field stays empty and the guardian province key stays 0.
            If m.Fk_EncarregadoEducacaoHasValue Then

                Dim dtaef As InovarServices.DALDTOs.DTOEncEducacao = _MatriculaService.DaDadosEncarregadoEducacao(m.Fk_EncarregadoEducacao)

                Dim nac As New DALMISI.Parentesco_Misi(dtaef.Tipo)
                If Not nac.IsNew Then sGrauParentesco = nac.Parentesco

                GeogIDEE = dtaef.Fk_Provincia
                sNomEE = dtaef.Nome

                ' Guardian lookup keys are plain integers, so a value of 0 or less counts as not
                ' set, in place of the HasValue checks used for the student.
                If dtaef.Fk_Naturalidade > 0 Then
                    Dim nac2 As New DALMISI.Nacionalidade_Misi(dtaef.Fk_Naturalidade)
                    If Not nac2.IsNew Then
                        sNaturalidadeEE = nac2.Nacionalidade
                    End If
                End If
                If dtaef.Fk_Nacionalidade > 0 Then
                    Dim nac2 As New DALMISI.Nacionalidade_Misi(dtaef.Fk_Nacionalidade)
                    If Not nac2.IsNew Then
                        sNacionalidadeEE = nac2.Nacionalidade
                    End If
                End If
                If dtaef.Fk_FormacaoProfissional > 0 Then
                    Dim nac2 As New DALMISI.FormacaoAcademica_Misi(dtaef.Fk_FormacaoProfissional)
                    If Not nac2.IsNew Then
                        sFormacaoAcademicaEE = nac2.FormacaoAcademica
                    End If
                End If


                If dtaef.Fk_Profissao > 0 Then
                    Dim nac2 As New DALMISI.Profissao_Misi(dtaef.Fk_Profissao)
                    If Not nac2.IsNew Then
                        ' The guardian's profession goes into sProfissaoPai, which later fills
                        ' ProfissaoEE rather than ProfissaoPai.
                        sProfissaoPai = nac2.Profissao
                    End If
                End If


                If dtaef.Fk_SituacaoEmprego > 0 Then
                    Dim nac2 As New DALMISI.SituacaoEmprego_Misi(dtaef.Fk_SituacaoEmprego)
                    If Not nac2.IsNew Then
                        sSituacaoEmpregoEE = nac2.SituacaoEmp
                    End If
                End If
                sContatoEE = String.Join(" / ", {dtaef.Telemovel, dtaef.Telefone})

                sEmail = dtaef.Email
                sMoradaEE = dtaef.Residencia
                ' The postal code parts are joined with a hyphen, and the locality follows after a
                ' space.
                sLocalidade = dtaef.CP4 & "-" & dtaef.CP3 & " " & dtaef.Localidade

            End If

        End If
#Region " Foto do Aluno "

        Dim ip As New InovarServices.EnsinoBasico.ImpressoesService
        ' Fetched by student key. Its conversion to an image happens later, inside the guarded
        ' block.
        Dim photo As Byte() = ip.DaFotoAluno(pkAluno)

#End Region

        ' Other enrolments of the same school year, leaving out the one used above.
        Dim matriculas = _MatriculaService.Get_MatriculaETurma(pkAluno, SessionHelper.GetFromSession.AnoLectivo.Inteiro).Where(Function(x) x.Key <> idMatricula)

        Dim nTurmaNumero3 As String() = {"", ""}
        ' Looks at no more than two other enrolments. Each pass fills its own entry of
        ' nTurmaNumero3.
        For index = 0 To 1
            ' Stops when fewer enrolments remain. With one other enrolment, index 0 fills the
            ' first slot and index 1 exits, leaving the second slot empty.
            If (matriculas.Count - 1) < index Then Exit For
            Dim matr As New DALENSINOBASICO.Matricula(matriculas(index).Key)
            nTurmaNumero3(index) = TurmaService.DaNomeTurmaParaImpressao(matr.Fk_Turma, True)
        Next

        Dim record As New AN22.Construtor
        record.AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
        ' The first class slot holds the current year, class and number. Slots 2 and 3 hold the other
        ' enrolments.
        record.AnoTurmaNumOrdam_1 = nTurmaNumero1 & " - Turma " & sT & " - " & sNumero
        record.AnoTurmaNumOrdam_2 = nTurmaNumero3(0)
        record.AnoTurmaNumOrdam_3 = nTurmaNumero3(1)
        record.ArquivoBI = sArquivoID
        record.Cedula = sCedula
        record.ContatoEE = sContatoEE
        record.ContatoMae = TelefoneMae
        record.ContatoPai = telefonePai
        record.DataNascimento = alu.Nascimento
        record.EmailAluno = alu.Email
        record.EmailEE = sEmail
        record.EmissaoBI = sBiData
        record.EntidadeEmpregadoraMae = alu.EntidadeEmpregadoraMae
        record.EntidadeEmpregadoraPai = alu.EntidadeEmpregadoraPai
        record.EscalaeSubsidio = EscalaoAse
        record.Escola = EscolaService.DaNomeEscolaPelaTurma(FK_Turma)
        record.FormacaoAcademicaEE = sFormacaoAcademicaEE
        record.FormacaoAcademicaMae = sFormacaoAcademicaMae
        record.FormacaoAcademicaPai = sFormacaoAcademicaPai
        ' Ties the printed report to the button's code text.
        record.IDRelatorio = ButtonText
        ' These two fields are always sent empty.
        record.LEI = ""
        record.LEII = ""
        ' Joins both address lines with a space, even when the second line is empty.
        record.MoradaAluno = alu.Residencia & " " & alu.Residencia2
        record.MoradaEE = sMoradaEE
        record.Nacionalidade = sNacionalidade
        record.NacionalidadeEE = sNacionalidadeEE
        record.NacionalidadeMae = sNacionalidadeMae
        record.NacionalidadePai = sNacionalidadePai
        record.Naturalidade = sNaturalidade
        record.NaturalidadeEE = sNaturalidadeEE
        record.NaturalidadeMae = sNaturalidadeMae
        record.NaturalidadePai = sNaturalidadePai
        record.NBeneficiario = sNBeneficiario
        ' The special needs answer reuses sGrupoRISCO, which is set from the enrolment's
        ' AlunoComNEE flag.
        record.NecessidadesEducEspeciais = sGrupoRISCO
        record.NFiscal = sNFiscal
        record.NISS = utils.TryGetValue(Of String)(alu.SubsidioNumero, "")
        record.NomeAluno = alu.Nome
        record.NomeEE = sNomEE
        record.NomeMae = alu.Mae
        record.NomePai = alu.Pai
        record.NumBI = sDocIdent
        record.NumElemAgregadoFamiliar = sNREAF
        record.NumProcesso = alu.NumeroProcesso
        record.ParentescoEE = sGrauParentesco
        record.Passaporte = sPassaporte
        record.ProfissaoEE = sProfissaoPai
        record.ProfissaoMae = sProfisaoMae
        record.ProfissaoPai = sProfisaoPai
        ' Provinces are looked up for the student's residence key and for the guardian key, which
        ' is still 0 when there is no guardian.
        Dim sProvinciaAluno = New DALMISI.Ao_Provincium(alu.Fk_ProvinciaResidencia).Designacao
        Dim sProvinciaEE = New DALMISI.Ao_Provincium(GeogIDEE).Designacao
        record.ProvinciaMoradaAluno = sProvinciaAluno
        record.ProvinciaMoradaEE = sProvinciaEE
        record.Sexo = sSexo
        record.SituacaoEmpregoEE = sSituacaoEmpregoEE
        record.SituacaoEmpregoMae = sSituacoProfissionalMae
        record.SituacaoEmpregoPai = sSituacoProfissionalPai
        record.SSaude = sServicoSocial
        record.TelfAluno = alu.TELEFONE1
        record.TelmAluno = alu.Telemovel
        record.TemComputadorCasa = sTemComputador
        record.TemInternetCasa = sTemInternet
        record.ValidadeBI = sDataValidadeBi
        ' The next vaccine date is computed against today's date at the time of printing.
        record.ValidadeVacina = AlunoService.GetStringDataProximaVacina(alu.Pk_IdentAluno, Now.Date)
        ' The abbreviation comes from the document type id, whichever identity document was chosen
        ' above.
        record.TipoDocIdent = New DALENSINOBASICO.Z_TipoIdentificacao(alu.Id_TipoDocIdent).Abreviatura


        Dim report As AN22.Relatorio = New AN22.Relatorio(record)

        ' Any exception while converting or attaching the photo is swallowed, so the report is
        ' still published, only without the photo.
        Try
            Dim formulafoto As New AN22.Formula
            formulafoto.FotoAluno = photo.ToImage
            report.SetToReport(formulafoto)
        Catch ex As Exception

        End Try
        ' Publishes as PDF, sending it when _send is True, and keeps the returned bytes for the
        ' PDF property.
        _pdf = Me.Publish(report, _send, DownloadContentType.Pdf, ".pdf")
    End Sub


End Class
