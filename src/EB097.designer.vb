Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions
Imports Relatorios.Alunos
Imports Relatorios.Common
Public Class EB097
    Inherits ButtonTelerik
    Implements IAmReportButton

    Dim _send As Boolean = True
    Dim _pdf As Byte()

    'PDF
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    'Sobre
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each element In [Enum].GetValues(GetType(ReportDataNeeded))
                result(element) = False
            Next
            result.Item(ReportDataNeeded.Turma) = True
            result.Item(ReportDataNeeded.Turmas) = True
            Return result
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB097")
        ButtonToolTip = "Relação de sumário não elaborados"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma) : Exit Sub
        End If

        PrePrint.Open(AddressOf DatasEscolhidas, PrePrint.Opcao.Data, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.ApenasSumariosComFaltaProfessor)
    End Sub

    Private Sub DatasEscolhidas(opcoes As PrePrintDTO)
        Cursor = Cursors.WaitCursor
        _pdf = Nothing
        Dim sh = SessionHelper.GetFromSession
        If sh.Report.Turmas.Count > 0 Then
            For Each kvp In sh.Report.Turmas
                Imprime(kvp.Key, opcoes)
            Next
        Else
            Imprime(sh.Report.FK_Turma, opcoes)
        End If
        _pdf = PublishWithFileName(_send, opcoes, NomeReduzidoRelatorio)
        Cursor = Cursors.Default
    End Sub


    Private Sub Imprime(pkTurma As Integer, opcoes As PrePrintDTO)
        Dim FS As New FaltaSumarios
        Dim rpt As New DTOReport

        Dim oTurmaService As New TurmaService
        Dim c As New Relatorios.Alunos.EB097.Construtor
        c.DataDeXaY = opcoes.Data.To_ddmmyyyy_ZeroPadded.ToString
        c.Turma = oTurmaService.DaNomeTurmaComAno(pkTurma).ToString
        c.IDRelatorio = "EB097"


        Dim rel_eb097 As New Relatorios.Alunos.EB097(c)

        Dim fs_eb097 = FS.FaltasProfessoresSumariosEntreDatasPorTurmaEB034(opcoes.Data.Date, opcoes.Data.Date, pkTurma, False, rpt.MyApp.Config.NumPautaTurmaProcesso, opcoes.HoraInicioHoraTermo, False, False)
        If fs_eb097.Count <> 0 Then

            Dim query_eb097 As IEnumerable(Of InovarServices.FaltaSumarios.DTOFaltasSumarios)
            'APENAS COM FALTA DO PROFESSOR
            If Not opcoes.ApenasSumariosComFaltaProfessor Then
                query_eb097 = (From x In fs_eb097 Where Not x.SumarioFeito)

            Else
                query_eb097 = (From x In fs_eb097 Where Not x.SumarioFeito And Not x.ProfessorNaoFaltou)

            End If

            If query_eb097.Count <> 0 Then

                Dim formula = New Relatorios.Alunos.EB097.Formula

                For Each falta_sumario In query_eb097.OrderBy(Function(x) x.DataSumario).ThenBy(Function(x) x.HoraInicio).ThenBy(Function(x) x.Disciplina)
                    falta_sumario.ValidaParaEB097()

                    formula.ListaDados.Add(New Relatorios.Alunos.EB097.Formula.Dados With {
                    .Disciplina = falta_sumario.Disciplina,
                    .Professor = falta_sumario.ProfessorOriginal,
                    .Tempo = falta_sumario.Tempo,
                    .LinhaVermelha = Not falta_sumario.ProfessorNaoFaltou
                    })
                Next

                rel_eb097.SetToReport(formula)
                If rel_eb097 IsNot Nothing Then
                    AddPage(rel_eb097, opcoes.Formato, False)
                End If

            End If

        End If


    End Sub

End Class
