' Builds the simplified individual student record report as PDF pages, one per student, and logs
' the sensitive fields it shows. A click runs Print(), which checks that a student or class is
' selected and opens the pre-print dialog. The dialog calls back Print(PrePrintDTO), which works
' out the student ids from the session's report selection, adds one page per id through
' ImprimeMapa021, publishes the pages into _PDF and writes one RGPD log. The RGPD user, caller IP
' and view name are captured at the start of the callback, so the log written after publishing can
' use them.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared

Public Class EB021S : Inherits ButtonTelerik : Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Whether the published report is sent. It stays True until Print(send) sets it, and the value
    ''' then carries over to later prints.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes of the last published report, exposed through PDF. It is Nothing until a print
    ''' finishes.
    ''' </summary>
    Private _PDF() As Byte
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Session helper read once when the button is built. Print and its callback take the report
    ''' selection (student, class, enrolments) from it.
    ''' </summary>
    Private _mysession As SessionHelper = SessionHelper.GetFromSession

    Public Overloads ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property

    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Combines the type name with the button text through PrintHelper. The result is also
            ' used as the published file name and as the page id in the formula.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB021a")
        ButtonToolTip = "Ficha Individual do Aluno Simplificada"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()

    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts off, so only the class and student flags set
            ' below are requested.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each op In [Enum].GetValues(GetType(ReportDataNeeded))
                d(op) = False
            Next
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Aluno) = True
            Return d
        End Get
    End Property

    Private Overloads Sub Print()


        ' Printing needs at least a student or a class. With both ids zero it warns and stops
        ' before the dialog opens.
        If _mysession.Report.FK_Aluno = 0 AndAlso _mysession.Report.FK_Turma = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a) nem a turma.")
            Return
        End If

        Cursor = Cursors.WaitCursor

        ' The dialog offers the maximised photo and guardian contact options and passes the user's
        ' choices to Print(PrePrintDTO).
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.FotografiaMaximizada, PrePrint.Opcao.IncluirDadosContactoEE)
    End Sub

    Private Overloads Sub Print(conf As PrePrintDTO)
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        Dim list As New List(Of Integer)

        ' Selection order: the enrolment list comes first (the current student plus every
        ' enrolment value), then every student enrolled in the class, then the single student.
        ' With none of these the list stays empty.
        If _mysession.Report.Matriculas IsNot Nothing AndAlso _mysession.Report.Matriculas.Any() Then
            list.Add(_mysession.Report.FK_Aluno)
            For Each entry In _mysession.Report.Matriculas
                list.Add(entry.Value)
            Next
        ElseIf _mysession.Report.FK_Turma > 0 Then
            Dim matriculas = New InovarDal.DALENSINOBASICO.MatriculaCollection().Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma, _mysession.Report.FK_Turma).Load
            list = (From x In matriculas Select x.Fk_Aluno).ToList
        ElseIf _mysession.Report.FK_Aluno > 0 Then
            list.Add(_mysession.Report.FK_Aluno)
        End If
        ' Removes repeats. For example, current student 15 also listed among the enrolments gives
        ' one page, not two.
        list = list.Distinct.ToList
        For Each idAluno In list
            ImprimeMapa021(idAluno, conf.FotografiaMaximizada, conf.IncluirDadosContactoEE)
        Next

        Cursor = Cursors.Default
        Cursor = Cursors.WaitCursor

        ' Publishing only after every page is added puts all the students in one PDF.
        _PDF = PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)
        ' The log covers every id that got a page. SaveRGPDLog does nothing for an empty list.
        SaveRGPDLog(list)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reads one student's identification record and lookup tables, fills the report's formula
    ''' fields and adds one page to this button's document.
    ''' </summary>
    Private Sub ImprimeMapa021(pkAluno As Integer, fotografiaMaximizada As Boolean, incluirDadosContactoEE As Boolean)

        Dim utl As New InovarServices.GLOBAL_.UtilService
        Dim matSvc As New InovarServices.EnsinoBasico.MatriculaService
        Dim svcA As New InovarServices.GLOBAL_.AlunoService
        Dim svcE As New InovarServices.GLOBAL_.EscolaService
        Dim svcT As New InovarServices.EnsinoBasico.TurmaService

        Dim data As New DTOReport
        Dim a As New InovarDal.DALIDENT.IdentAluno(pkAluno)

        ' Defaults to the female label; only sex "M" switches it.
        Dim sexo As String = "Feminino"
        Dim nacionalidade As String = ""
        Dim naturalidade As String = ""
        Dim morada As String = ""

        If a.Id_NaturalidadeHasValue Then
            Dim nat As New InovarDal.DALMISI.Nacionalidade_Misi(a.Id_NaturalidadePais)
            If Not nat.IsNew Then
                naturalidade = nat.Nacionalidade
            End If
        End If

        If a.Id_NacionalidadeHasValue Then
            Dim nac As New InovarDal.DALMISI.Nacionalidade_Misi(a.Id_Nacionalidade)
            If Not nac.IsNew Then
                nacionalidade = nac.Nacionalidade
            End If
        End If

        If a.Sexo = "M" Then sexo = "Masculino"

        ' PK O DOC IDENT
        Dim peloMenosUm As Boolean = False
        Dim docIdent As String = ""
        Dim tipoDocIdent As String = ""
        Dim tb = utl.DaTipoIdentificacao(False)
        ' Another identity document takes priority, and its type comes from the table row matching
        ' Id_TipoDocIdent. Otherwise the Bi number is used with the type row whose key is 1. With
        ' neither, both stay empty.
        If utl.TryGetValue(Of String)(a.OutroDocIdent, "") <> "" Then
            peloMenosUm = True
            docIdent = a.OutroDocIdent
            tipoDocIdent = tb.Select("PKTipoIdent = " & a.Id_TipoDocIdent)(0)("Abrev")
        Else
            If a.BiHasValue Then
                peloMenosUm = True
                docIdent = a.Bi
                tipoDocIdent = tb.Select("PKTipoIdent = 1")(0)("Abrev")
            End If
        End If

        Dim data_bi As String = ""
        If a.Data_BiHasValue Then
            data_bi = a.Data_Bi
        End If
        Dim passaperte As String = utl.TryGetValue(Of String)(a.Passaporte, "")
        Dim nFiscal As String = utl.TryGetValue(Of String)(a.NFiscal, "")

        Dim nBenef As String = utl.TryGetValue(Of String)(a.N_Benef, "")

        Dim servicoSocial As String = ""
        If a.Id_Servico_SocialHasValue Then
            Dim ss As New InovarDal.DALMISI.SistemaSaude(a.Id_Servico_Social)
            If Not ss.IsNew Then
                servicoSocial = ss.Nome
            End If
        End If


        ' The postal line is built as CP4-CP3 Localidade, so 1234, 567 and a locality give
        ' "1234-567 Locality".
        Dim cp = utl.DaDadosCodigoPostal(utl.TryGetValue(Of String)(a.Id_Codigo_Postal, ""))
        Dim codPostalLocalidade As String = cp.CP4
        codPostalLocalidade += "-" + cp.CP3
        codPostalLocalidade += " " + cp.Localidade

        Dim codFreguesia = utl.DaCodFreguesia(utl.TryGetValue(Of Integer)(a.Id_Naturalidade, 0))
        ' The concelho code is the first four characters of the parish code and the district code
        ' the first two, so "110612" gives "1106" and "11".
        Dim codConcelho = Mid(codFreguesia, 1, 4)
        Dim codDistrito = Mid(codFreguesia, 1, 2)
        Dim concelho = New InovarDal.DALMISI.Concelhos_Misi(utl.DaIDConcelho(codConcelho))
        Dim freguesia = New InovarDal.DALMISI.Freguesias_Misi(utl.DaIDFreguesia(codFreguesia))

        Dim AnoTurmaAluno = svcA.DaAnoTurmaAluno(pkAluno, data.MySession.AnoLectivo.Inteiro)
        Dim ano As Integer = 0
        ' Keeps the third #-separated field of the last entry, so a last entry "a#b#7" yields 7.
        ' With no entries ano stays 0.
        For i As Integer = 0 To AnoTurmaAluno.Count - 1
            ano = CInt(Split(AnoTurmaAluno.Item(i), "#")(2))
        Next

        Dim imp As New InovarServices.EnsinoBasico.ImpressoesService
        imp.ImprimirFotoAluno(pkAluno)

        Dim dadosEE As Relatorios.Alunos.EB021_simplificada.DadosEE = Nothing
        ' Guardian data is looked up through that year's enrolment only when the dialog asked for
        ' it. Otherwise dadosEE stays Nothing for the report.
        If incluirDadosContactoEE Then
            Dim idMatricula = matSvc.DaIDMatriculaAluno(pkAluno, ano)

            Dim encEducacao = matSvc.DaDadosEncarregadoEducacao(New InovarDal.DALENSINOBASICO.Matricula(idMatricula).Fk_EncarregadoEducacao)
            dadosEE = New Relatorios.Alunos.EB021_simplificada.DadosEE
            dadosEE.NomeEE = encEducacao.Nome
            dadosEE.MoradaEE = encEducacao.Residencia
            dadosEE.EmailEE = encEducacao.Email
            dadosEE.ContatoEE = String.Join(" / ", encEducacao.Telemovel, encEducacao.Telefone)
            dadosEE.CodPostalEE = encEducacao.CP4 & "-" & encEducacao.CP3 & " " & encEducacao.Localidade
            ' The relationship text is set only when the Tipo lookup finds a record.
            Dim parentesco As New InovarDal.DALMISI.Parentesco_Misi(encEducacao.Tipo)
            If Not parentesco.IsNew Then
                dadosEE.ParentescoEE = parentesco.Parentesco
            End If
        End If


        Dim relatorio = New Relatorios.Alunos.EB021_simplificada.Relatorio(fotografiaMaximizada, incluirDadosContactoEE, dadosEE)

        Dim img As System.Drawing.Image = New InovarDal.DALIMAGENS.Imagem(InovarDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, pkAluno).ImagemX.ToImage


        Dim f As New Relatorios.Alunos.EB021_simplificada.Formula
        f.CodigoPostal = codPostalLocalidade
        f.DataNascimento = a.Nascimento
        f.FotoAluno = img
        f.IDRelatorio = NomeReduzidoRelatorio
        f.Morada = a.Residencia
        f.Nacionalidade = nacionalidade
        f.Naturalidade = naturalidade
        f.NBeneficiario = nBenef
        f.NISS = utl.TryGetValue(Of String)(a.SubsidioNumero, "")
        f.NFiscal = nFiscal
        f.NomeAluno = a.Nome
        f.Sexo = sexo
        f.TipoDocIdent = tipoDocIdent
        f.NumDocIdent = docIdent

        ' The formula is the report's single data source. SetToReport binds it before the page is
        ' added.
        relatorio.AddSource(f)

        relatorio.SetToReport()

        Me.AddPage(relatorio)

    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If idsAlunos.HasItems Then
            ' Names the sensitive fields printed; one log entry covers all the students.
            Dim campos As List(Of String) = {"Data de nascimento", "Doc. Ident", "NIF", "NISS", "Morada", "Foto do aluno"}.ToList
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.ToList), campos, _entUtilizador))
        End If
    End Sub

End Class
