' Produces a certificate PDF for the student held in the session, using the record returned by
' GestorDeHabilitacoes. Header data (identity, parents, document, birthplace, course, and the
' signing date and place) goes into a Construtor handed to the report, and each discipline in the
' record becomes one Formula row. Unlike AO_01 to AO_03, the button text is the plain "AO04"
' without the certification helper, and NeededData asks for Turma and Aluno instead of Disciplina.
' Delivery uses the same _send flag.
Imports InovarServices
Imports InovarMais.Reporting
Imports InovarMais.Core.Extensions

Public Class AO_04
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()

        ButtonText = "AO04"
        ButtonToolTip = "Certificado de Habilitações"

        SetActionToPrintClick(AddressOf Print)

    End Sub

#Region "Extender"

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

#End Region

    Private _send As Boolean = True
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get

            Dim dicData As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                dicData(DirectCast(value, ReportDataNeeded)) = False
            Next

            dicData(ReportDataNeeded.Turma) = True
            dicData(ReportDataNeeded.Aluno) = True

            Return dicData

        End Get
    End Property

    Private _PDF As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property

    Private Sub Print()

        Dim util As New GLOBAL_.UtilService
        Dim sess = SessionHelper.GetFromSession
        Dim gestorHabs As New Angola.GestorDeHabilitacoes
        Dim habs = gestorHabs.GetHabilitacaoRetep(sess.Report.FK_Aluno)

        ' A record flagged IsNew means none is stored. The user gets a warning, and the method
        ' returns before any PDF is built, sent or published.
        If habs.Habs.IsNew Then
            MyMsg.W("Não existe uma habilitação.")
            Exit Sub
        End If

        ' The course is looked up by the record's CodInterno, and its discipline list is searched
        ' later for the Formacao column.
        Dim curso As Cursos.Curso = New Cursos.Curso().CursoByID(habs.Habs.CodInterno)

        ' Identity data is read for the record's Fk_Aluno rather than straight from the session's
        ' student key.
        Dim ast As New InovarDal.DALIDENT.IdentAluno(habs.Habs.Fk_Aluno)
        Dim app = ApplicationHelper.GetFromApplication
        ' The signing day, month name and year all come from the current clock at print time, and
        ' the underscore runs leave fields to be filled in by hand.
        Dim construtor As New Relatorios.Alunos.AN04.Construtor() With
       {
          .AnoAssinatura = Now.Year,
          .AnoLetivo = sess.AnoLectivo.Texto,
          .AreaFormacao = curso.AreaFormacao,
          .ArquivoIdentificacao_BI = "____________",
          .Curso = curso.Nome.Replace("Curso:", ""),
          .DataEmissao_BI = ast.Data_Bi.To_ddmmyyyy_ZeroPadded,
          .DataNascimento = ast.Nascimento.To_ddmmyyyy_ZeroPadded,
          .DiaAssinatura = Now.Day,
          .LocalidadeAssinatura = app.Escola.LocalidadeImpressao,
          .Diretor_Instituto = app.Escola.NomeOrgaoGestao,
          .MesAssinatura = Utils.DaNomeMes(Now.Month, False),
          .Naturalidade = New InovarDal.DALMISI.Nacionalidade_Misi(ast.Id_Nacionalidade).Nacionalidade,
          .NomeAluno = ast.Nome,
          .NomeEscola = app.Escola.NomeImpressao,
          .NomeMae = ast.Mae,
          .NomePai = ast.Pai,
          .Numero_BI = ast.OutroDocIdent,
          .NumeroFolhaLivroTermos = habs.Habs.Folha,
          .NumeroProcessoIndividual = habs.Habs.Livro,
          .Provincia = New InovarDal.DALMISI.Ao_Provincium(ast.Fk_Provincia).Designacao,
          .Regime = "diurno",
          .SubDiretorPedagogico = "________________________________________"
       }

        Dim rel As New Relatorios.Alunos.AN04.Relatorio(construtor)
        Dim f As New List(Of Relatorios.Alunos.AN04.Formula)


        For Each ays In habs.Disciplinas

            Dim d As New Relatorios.Alunos.AN04.Formula

            d.Disciplinas = ays.Disciplina
            d.NotaNumericas = ays.Final

            ' Only numeric finals get a written-out form; a non-numeric final leaves
            ' NotaPorExtenso unset and appears only in NotaNumericas.
            If IsNumeric(ays.Final) Then
                d.NotaPorExtenso = (New GLOBAL_.UtilService).PorExtenso2(ays.Final)
            End If

            ' Matches on the discipline id; when the course has no such discipline, Formacao stays
            ' unset for that row.
            Dim discip = curso.Disciplinas.Find(Function(x) x.IDDisciplina = ays.Fk_Disciplina)

            If discip IsNot Nothing Then
                ' Uses the description of the first component of the first distribution entry.
                d.Formacao = discip.Distribuicao.First.Componentes.First.GetDescription
            End If

            f.Add(d)

        Next

        rel.SetToReport(f)

        _PDF = rel.ToPDF
        If _send Then SendFile(_PDF, "AO04.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _PDF, "AO04", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
    End Sub
End Class
