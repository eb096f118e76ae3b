Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions
Imports Relatorios.Alunos
Imports Relatorios.Common
Public Class EB096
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
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB096")
        ButtonToolTip = "Relação de sumário não elaborados (com Dias)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma) : Exit Sub
        End If
        PrePrint.Open(AddressOf DatasEscolhidas, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.ApenasSumariosComFaltaProfessor)
    End Sub

    Private Sub DatasEscolhidas(opcoes As PrePrintDTO)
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
        Dim d0 As Date = opcoes.DataInicio
        Dim d1 As Date = opcoes.DataTermo
        Dim oTurmaService As New TurmaService

        Dim c As New Relatorios.Alunos.EB096.Construtor
        c.DataDeXaY = d0.To_ddmmyyyy_ZeroPadded & " até " & d1.To_ddmmyyyy_ZeroPadded
        c.Turma = oTurmaService.DaNomeTurmaComAno(pkTurma).ToString
        c.IDRelatorio = "EB096"



        Dim fs_eb096 = FS.FaltasProfessoresSumariosEntreDatasPorTurmaEB034(d0, d1, pkTurma, False, rpt.MyApp.Config.NumPautaTurmaProcesso, opcoes.HoraInicioHoraTermo, False, False)

        If fs_eb096.Count <> 0 Then
            Dim rel_eb096 = New Relatorios.Alunos.EB096(c)

            Dim query_eb096 As IEnumerable(Of InovarServices.FaltaSumarios.DTOFaltasSumarios)
            'APENAS COM FALTA DO PROFESSOR
            If Not opcoes.ApenasSumariosComFaltaProfessor Then
                query_eb096 = (From x In fs_eb096 Where Not x.SumarioFeito)

            Else
                query_eb096 = (From x In fs_eb096 Where Not x.SumarioFeito And Not x.ProfessorNaoFaltou)

            End If

            If query_eb096.Count <> 0 Then

                For Each falta_sumario In query_eb096.OrderBy(Function(x) x.DataSumario).ThenBy(Function(x) x.HoraInicio).ThenBy(Function(x) x.Disciplina)
                    falta_sumario.Valida()

                    rel_eb096.AddSource(New Relatorios.Alunos.EB096.Formula With {
                    .Dia = falta_sumario.DataSumario.To_ddmmyyyy_ZeroPadded,
                    .Disciplina = falta_sumario.Disciplina,
                    .Professor = falta_sumario.ProfessorOriginal,
                    .Tempo = falta_sumario.Tempo,
                    .LinhaVermelhor = Not falta_sumario.ProfessorNaoFaltou
                    })
                Next

                rel_eb096.SetToReport()
                If rel_eb096 IsNot Nothing Then
                    AddPage(rel_eb096, opcoes.Formato, False)
                End If

            End If

        End If


    End Sub


End Class
