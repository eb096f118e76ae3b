' Prints student cards for every class selected in the session, with two students per report row,
' each with name, process number and photo. The parameterless Print requires at least one selected
' class. It captures the user entity, caller IP and a view label for the RGPD log, resets the
' student id list, and opens the PDF/DOC dialog. The dialog's callback runs Generate and then
' SendReport in an ASyncTask. Generate fills _idsAlunos while building the rows, and SendReport
' publishes and then logs those ids. The fields therefore carry state from Print through Generate
' to SaveRGPDLog, in that order.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos
Imports Relatorios.Alunos.EB181

Public Class EB181
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' _entUtilizador, _ip and _vista are set in Print before the dialog and read only by
    ''' SaveRGPDLog after publishing.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Holds the id of every student whose photo went into the current report; it is recreated on
    ''' each print.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = "EB181"
        ButtonToolTip = "Cartões de alunos"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each DV As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(DV) = False
            Next

            ' Only Turma and Turmas are marked as needed; every other ReportDataNeeded value stays
            ' False.
            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Turmas) = True

            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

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

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Sub Print()
        ' Unlike single-class reports, this one checks the Turmas collection, since all selected
        ' classes are printed.
        If SessionHelper.GetFromSession().Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
            _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
            _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
            ' A fresh list per print keeps the RGPD log from including students of an earlier run.
            _idsAlunos = New List(Of Integer)
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC)
        End If
    End Sub


    Private Sub Print(ByVal conf As PrePrintDTO)
        Dim data = New DTOReport With {
            .PrePrintConfis = conf
        }
        ' The lambdas capture data and conf, so Generate and SendReport keep their own signatures.
        Call New ASyncTask(300, "", Nothing).Run(Sub() Generate(data), Sub() SendReport(conf))
    End Sub

    Private Sub Generate(ByVal data As DTOReport)
        Dim Report = New Global.Relatorios.Alunos.EB181.Relatorio

        Dim Lista = New List(Of Formula)

        Dim AnoLetivo As String = data.MySession.AnoLectivo.Texto
        Dim AnoCorrente As Integer = DateTime.Now.Year
        Dim ImagemEscola As Image = data.MyApp.Escola.Logotipo.ToImage()

        Dim TurmaService = New InovarServices.EnsinoBasico.TurmaService()
        ' Each entry's Key is used as the class id for both the class name and the student list.
        For Each t In data.MySession.Report.Turmas
            Dim FK_Turma As Integer = t.Key
            Dim NomeTurma As String = TurmaService.DaNomeTurmaComAno(t.Key)

            'Pedir a lista dos  Alunos De Uma Turma
            Dim AlunosDaTurma As List(Of DTOAlunosTurma) = TurmaService.DaListaAlunosTurma(FK_Turma)

            ' The loop steps two students at a time, one row per pair. With 5 students, i takes
            ' the values 0, 2 and 4, so there are three rows and the last row has only ALUNO1.
            For i As Integer = 0 To AlunosDaTurma.Count - 1 Step 2
                Dim ALUNO1 = AlunosDaTurma(i)

                Dim FotoAluno1 = New AlunoService().DaFoto(ALUNO1.FK_Aluno)

                Dim LinhaRelatorio = New Formula With {
                    .AnoLetivo = AnoLetivo,
                    .NomeAluno1 = ALUNO1.NomeAluno,
                    .NumAluno1 = ALUNO1.NumeroProcesso.ToString(),
                    .Foto1 = FotoAluno1.ToWhiteImageIfEmpty,
                    .ImagemEscola = ImagemEscola,
                    .Turma = NomeTurma,
                    .ServicosAdministrativos = "O(A) " & data.MyApp.Escola.TipoChefeServicosAdministrativos
                }

                _idsAlunos.Add(ALUNO1.FK_Aluno)

                ' The second slot is filled only when a next student exists; otherwise NomeAluno2,
                ' NumAluno2 and Foto2 stay unset on the last row of an odd-sized class.
                If i + 1 <= AlunosDaTurma.Count - 1 Then
                    Dim ALUNO2 = AlunosDaTurma(i + 1)

                    Dim FotoAluno2 = New AlunoService().DaFoto(ALUNO2.FK_Aluno)

                    LinhaRelatorio.NomeAluno2 = ALUNO2.NomeAluno
                    LinhaRelatorio.NumAluno2 = ALUNO2.NumeroProcesso.ToString()
                    LinhaRelatorio.Foto2 = FotoAluno2.ToWhiteImageIfEmpty

                    _idsAlunos.Add(ALUNO2.FK_Aluno)
                End If

                Lista.Add(LinhaRelatorio)

            Next
        Next

        ' All rows from all classes go into a single report before SetToReport and AddPage, so the
        ' output is one document in the chosen format.
        Report.AddRows(Lista)
        Report.SetToReport()

        Me.AddPage(Report, data.PrePrintConfis.Formato, False)

    End Sub

    Private Sub SendReport(ByVal conf As PrePrintDTO)
        _pdf = PublishWithFileName(_send, conf, NomeReduzidoRelatorio)
        ' The log is written after publishing and uses the ids collected by Generate.
        SaveRGPDLog(_idsAlunos)
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' With no students collected, nothing is logged.
        If idsAlunos.HasItems Then
            Dim dadosEnvolvidos = {"Foto do aluno"}.ToList
            ' Distinct removes repeats, so a student listed in two selected classes yields one id
            ' in the log's entity list, tagged with the student photo as the data involved.
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), dadosEnvolvidos, _entUtilizador))
        End If
    End Sub
End Class
