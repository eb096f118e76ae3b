' Lists a student's enrolment renewal submissions in a grid and lets the user download each one as
' a PDF, writing a data-protection access log entry on every download. Populate reads the student
' and enrolment from the session, generates renewals once if none are logged, then reloads the
' list and tags each row with its submission. A click on the file column reads that tag, logs the
' access using the student and view name Populate stored, and sends the file. Populate must run
' before any click.
Imports Gizmox.WebGUI.Forms
Imports i9.Services
Imports InovarDal.DALIMAGENS
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices
Imports InovarServices.Consulta
Imports System.Web.UI.WebControls

Public Class JListaRenovacoes

    ''' <summary>
    ''' Set to True when no submissions exist even after generation; nothing here resets it to
    ''' False.
    ''' </summary>
    Public Property NaoTemFicheiros As Boolean

    ' ALTERAÇÕES RGPD

    Private Property _alunoParaRGPD As IdsAlunoMatricula
    Private Property _vista As String

    Public Sub Populate()
        dgtFile.SetBtFileTemplate()
        Dim sessao = SessionHelper.GetFromSession
        _alunoParaRGPD = New IdsAlunoMatricula(sessao.Report.FK_Aluno, sessao.Report.FK_Matricula)
        Dim reportTemplate As New EB194
        ' Combined short and long report names, used as the prefix of every log description.
        _vista = $"{reportTemplate.NomeReduzidoRelatorio} {reportTemplate.NomeExtensoRelatorio}"
        Dim submissoes = New RenovacaoServiceNew().GetLogSubmissoes(sessao.Report.FK_Aluno)
        ' With no logged submissions, renewals are generated for the enrolment, so the list must
        ' be queried again below.
        If submissoes.Count = 0 Then
            Dim tp = New GeradorRenovacao
            tp.CorregeParaAluno(sessao.Report.FK_Matricula)
        End If

        submissoes = New RenovacaoServiceNew().GetLogSubmissoes(sessao.Report.FK_Aluno)
        If Not submissoes.Any Then NaoTemFicheiros = True
        For Each submissao As LogRenovacaoMatricula In submissoes
            DG.Rows.Add(submissao.Codigo & " - " & submissao.CreatedOn.To_ddmmyyyyhhmmss)
            DG.LastRow.Tag = submissao
        Next
    End Sub

    Private Sub DG_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellClick

        ' Skips the header row (index -1) and clicks outside the file column.
        If e.ColumnIndex <> dgtFile.Index OrElse e.RowIndex < 0 Then Return

        Dim submissao As LogRenovacaoMatricula = DG.Rows(e.RowIndex).Tag
        SaveRGPDLog(submissao.Codigo)

        SendFile(submissao.Ficheiro, submissao.Codigo & ".pdf", DownloadContentType.Pdf)
    End Sub

    Private Sub SaveRGPDLog(ficheiro As String)

        ' Maps each entity type to the field labels recorded in the log.
        Dim entidadesComAlteracoes As New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))

        ' 0 - Aluno
        entidadesComAlteracoes(InovarServices.RGPD_Helper.TipoEntidadeRGPD.DadosPessoaisAluno) = New List(Of String) From {
            "Data de nascimento",
            "Doc. Ident",
            "NIF",
            "NISS",
            "Morada",
            "Contactos",
            "Foto do aluno",
            "Vacinas"
        }

        ' 1 - Ficha saude
        entidadesComAlteracoes(InovarServices.RGPD_Helper.TipoEntidadeRGPD.FichaSaude) = New List(Of String) From {
            "NEE",
            "Autorização de saída"
        }

        ' 4 - Pais - encarregados de educação
        entidadesComAlteracoes(InovarServices.RGPD_Helper.TipoEntidadeRGPD.EncarregadosEducacao) = New List(Of String) From {
            "Morada",
            "Contactos",
            "NIF"
        }


        ' Logs one entry for the pair captured in Populate, with the caller IP and "view: code" as
        ' description.
        InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(
          New List(Of IdsAlunoMatricula) From {_alunoParaRGPD},
          True,
          True,
          False,
          False,
          True,
          False,
          General.GetCallerIP(Me),
          "LandaRia",
          $"{_vista}: {ficheiro}",
          RGPD_Helper.GetEntidadeUtilizador,
          entidadesComAlteracoes)

    End Sub


End Class
