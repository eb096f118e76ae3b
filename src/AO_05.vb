' Builds a diploma PDF for the student selected in the session and either downloads it or
' publishes it as a print message. Print finds the student's certificate record, stops with a
' warning when there is none, and then loads the course and the student's identity data. It
' computes the final grade and fills an AN05.Construtor with school, student and date data.
' AN05.Relatorio turns it into bytes. The _send flag decides between download and message, and
' Print(send) sets it only for one call.
Imports Relatorios.Alunos
Imports InovarDal
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico
Imports InovarServices.Angola
Imports InovarServices.Cursos
Imports InovarMais.Core.Extensions
Imports InovarMais.Reporting

Public Class AO_05
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True so a plain button click downloads the file; only Print(send) changes it,
    ''' and only for one call.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes of the last generated diploma, exposed through PDF.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = "AO05"
        ButtonToolTip = "Diploma"
        SetActionToPrintClick(AddressOf Me.Print)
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

    Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag is set before the private Print runs and reset to True right after it, so a
        ' caller asking for no download does not affect later clicks.
        _send = send
        Print()
        _send = True
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so the button declares no teaching level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value gets a key set to False first, so reading any key with
            ' Item never throws for a missing entry; only Turma and Aluno are then switched on.
            Dim list As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v In System.Enum.GetValues(GetType(ReportDataNeeded))
                list.Item(v) = False
            Next
            list.Item(ReportDataNeeded.Turma) = True
            list.Item(ReportDataNeeded.Aluno) = True
            Return list
        End Get
    End Property

    Private Sub Print()
        Dim ss = New InovarServices.GLOBAL_.UtilService()
        Dim sh = SessionHelper.GetFromSession()
        Dim hab = New GestorDeHabilitacoes().GetHabilitacaoRetep(sh.Report.FK_Aluno)
        ' With no certificate record there is nothing to print, so the method warns and leaves
        ' without touching _pdf.
        If hab.Habs.IsNew Then
            MyMsg.W("Não existe uma habilitação.")
            Exit Sub
        End If
        Dim curso = New Curso().CursoByID(hab.Habs.CodInterno)
        Dim ano = New DALIDENT.IdentAluno(hab.Habs.Fk_Aluno)
        Dim ah = ApplicationHelper.GetFromApplication()

        'media final
        Dim media As Integer = 0
        ' The Media score counts twice and Pat once, both rounded to a whole number. For example,
        ' Media 15 and Pat 11 give 41 / 3 = 13.67, which becomes 14. If either value is not
        ' numeric, the grade stays 0.
        If IsNumeric(hab.Habs.Media) AndAlso IsNumeric(hab.Habs.Pat) Then
            media = Math.Round(Math.Round(((hab.Habs.Media * 2) + hab.Habs.Pat) / 3, 0, MidpointRounding.AwayFromZero))
        End If

        ' The issue day, month and year come from the current date at print time. The underscores
        ' for Subdiretor print as an empty line.
        Dim rel = New AN05.Construtor() With {
                .AnoEmissaoDiploma = Now.Year,
                .AnoLetivo = sh.AnoLectivo.Texto,
                .AreaFormacao = curso.AreaFormacao,
                .ArquivoEmissaoBI = "",
                .ClassificacaoFinal_extenso = New InovarServices.GLOBAL_.UtilService().PorExtenso2(media),
                .ClassificacaoFinal_numero = media,
                .Curso = curso.Nome.Replace("Curso:", ""),
                .DataEmissaoBI = ano.Data_Bi.To_ddmmyyyy_ZeroPadded(),
                .DataNascimento = ano.Nascimento.To_ddmmyyyy_ZeroPadded(),
                .DiaEmissaoDiploma = Now.Day,
                .LocalidadeEmissaoDiploma = ah.Escola.LocalidadeImpressao,
                .Diretor = ah.Escola.NomeOrgaoGestao,
                .Instituto = ah.Escola.NomeImpressao,
                .MesEmissaoDiploma = Utils.DaNomeMes(Now.Month, False),
                .Naturalidade = New DALMISI.Nacionalidade_Misi(ano.Id_Nacionalidade).Nacionalidade,
                .NomeAluno = ano.Nome,
                .NomeMae = ano.Mae,
                .NomePai = ano.Pai,
                .NumeroBI = ano.OutroDocIdent,
                .NumeroProcessoIndividual = hab.Habs.Livro,
                .NumFolhaLivroTermos = hab.Habs.Folha,
                .Provincia = New DALMISI.Ao_Provincium(ano.Fk_Provincia).Designacao,
                .Regime = "diurno",
                .Subdiretor = "________________________________________",
                .TipoFormacao = "Formação Média Técnica"
            }
        Dim reb = New AN05.Relatorio(rel)
        _pdf = reb.ToPDF
        ' When _send is True the bytes go to the user as AO05.pdf. Otherwise an ImprimeRelatorio
        ' message carries them with the session id.
        If _send Then Me.SendFile(_pdf, "AO05.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "AO05", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))

    End Sub


End Class
