' Builds the EB098 report, which lists, per teacher, the scheduled lessons where the teacher was
' absent or, optionally, was present but wrote no summary. A click runs the parameterless Print,
' which checks the session and opens the PrePrint options dialog. The dialog calls back
' Print(opcoes), which keeps the options in OpcoesTemp and starts an ASyncTask. In the background,
' StartASyncPrint calls GenerateReport for one class or for each of the teacher's classes, and
' each call may add pages through AddPage. EndPrint then publishes them into _pdf. The session's
' teacher and class fields are overwritten along the way, so the order of these calls matters.
Imports System.Collections.Generic
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarProfissionalDAL2.Model
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarAlunos.Relatorios.Crystal
Imports InovarMais.Reporting
Imports InovarMais.Reporting.Shared
Imports EnsinoBasico.Utils
Imports System

Public Class EB098 : Inherits ButtonTelerik : Implements IAmReportButton

    ''' <summary>
    ''' The caption is built by PrintHelper from the type name and the code "EB098". The click is
    ''' bound to the parameterless Print, not the dialog callback.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB098")
        ButtonToolTip = "Relação de sumário não elaborados por professor"
        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "IAmReportButton"
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' EndPrint hands _send to Publish. It stays True for a plain click and is overwritten only by
    ''' Print(send).
    ''' </summary>
    Private _send As Boolean = True
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    Private _pdf As Byte()
    ''' <summary>
    ''' Interface entry point: it stores the flag and then follows the same path as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so the button declares no teaching levels.
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded member first gets a False entry, so the dictionary has a key
            ' for each one; only Turma and Professor are then switched on.
            Dim _returnValue = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each itm In [Enum].GetValues(GetType(ReportDataNeeded))
                _returnValue(CType(itm, ReportDataNeeded)) = False
            Next
            'preencher aqui as necessidades
            _returnValue(ReportDataNeeded.Turma) = True
            _returnValue(ReportDataNeeded.Professor) = True
            Return _returnValue
        End Get
    End Property
#End Region

    Private Sub Print()
        'quem é que foi
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))
        'dados
        Dim mySession = SessionHelper.GetFromSession
        'se o options veio do menu de gestão (cargo PCI ou V.Directora) neste momento já está definido qual foi o escolhido
        If mySession.Report.AImprimirPeloMenuGestao Then
            'não seleccionou professor
            If mySession.Report.FK_Professor = 0 Then
                ' The management-menu path relies on a teacher already chosen in the session.
                ' FK_Professor 0 means none was chosen, so printing stops before the dialog opens.
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente)
                Exit Sub
            End If
            ' The Docente option is left out here because the teacher is already fixed. The other
            ' branch adds it so the user picks one.
            Dim opt As PrePrint.Opcao() = {PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.TodasTurmas, PrePrint.Opcao.ApenasSumariosComFaltaProfessor}
            PrePrint.Open(AddressOf Print, opt)
            'se nao... lista professores e deixa escolher
        Else
            Dim opt As PrePrint.Opcao() = {PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.Docente, PrePrint.Opcao.TodasTurmas, PrePrint.Opcao.ApenasSumariosComFaltaProfessor}
            PrePrint.Open(AddressOf Print, opt)
        End If
    End Sub

    Private OpcoesTemp As PrePrintDTO
    Private Sub Print(opcoes As PrePrintDTO)
        'dados necessários
        Dim mySession = SessionHelper.GetFromSession
        OpcoesTemp = opcoes
        'não escolheu turma (todas ok)
        If (Not opcoes.TodosTurmas AndAlso mySession.Report.FK_Turma = 0) Then MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma) : Exit Sub
        Dim aSyncTask = New ASyncTask
        'enviar os parametros para o construtor 
        Dim myparam = New MyData With {
            .Config = opcoes
            }
        'imprimir 
        aSyncTask.Run(AddressOf StartASyncPrint, myparam, AddressOf EndPrint)
    End Sub
    Private Sub StartASyncPrint(data As MyData)

        'apenas valida o professor se nao estivermos a imprimir pela gestao
        If Not data.MySession.Report.AImprimirPeloMenuGestao Then
            ' Outside the management menu the teacher comes from the dialog. The session is
            ' overwritten with PK_Docente and the name before any query below reads them.
            data.MySession.Report.FK_Professor = data.Config.PK_Docente
            data.MySession.Report.Nome_Professor = data.Config.Docente
        End If
        If OpcoesTemp.TodosTurmas Then
            ' Fetches the distinct non-zero Fk_Turma values scheduled in Horario for the teacher,
            ' in ascending order, with the teacher id passed as a parameter. Example: rows 12, 12
            ' and 15 give classes 12 and 15, so two reports are generated in that order.
            Dim dt = SQL.Q(BdItem.BDGalmelioExternalDatabases, DB.Select(" distinct " & Horario.Columns.Fk_Turma).From(Horario.Schema).BuildSqlStatement & " WHERE " & Horario.Columns.Fk_Professor & " = @professor AND " & Horario.Columns.Fk_Turma & " > 0  ORDER BY " & Horario.Columns.Fk_Turma, SQL.Parameter("professor", data.MySession.Report.FK_Professor))

            'para todas as turmas do professor
            For Each row As DataRow In dt.Rows

                'muda turma no mysession
                data.MySession.Report.FK_Turma = row.Try(Horario.Columns.Fk_Turma, 0)

                'gera um relatório 
                GenerateReport(data)
            Next

        Else
            'apenas desta turma
            GenerateReport(data)
        End If
    End Sub
    ''' <summary>
    ''' Reads class and teacher from the session, so the caller must set FK_Turma first. The
    ''' header's period comes from DataInicio to DataTermo in zero-padded day/month/year form.
    ''' </summary>
    Private Sub GenerateReport(data As MyData)
        Dim crystalService = New ImpressoesService
        Dim professorService = New ProfessorService
        Dim sumarioService = New FaltaSumarios
        Dim utilService = New InovarServices.GLOBAL_.UtilService
        Dim cotrutorEB098 = New Relatorios.Alunos.EB098.Construtor With {
            .IDRelatorio = "EB098",
            .DataDeXaY = data.Config.DataInicio.To_ddmmyyyy_ZeroPadded & " a " & data.Config.DataTermo.To_ddmmyyyy_ZeroPadded,
            .Professor = data.MySession.Report.Nome_Professor
        }

        'inicia relatorio
        Dim myRelatorio = New Relatorios.Alunos.EB098(cotrutorEB098)

        'obtem dados 
        Dim resultRaw = sumarioService.FaltasProfessoresSumariosEntreDatasPorTurma(data.Config.DataInicio, data.Config.DataTermo, data.MySession.Report.FK_Turma, data.MySession.Report.FK_Professor, False, data.MyApp.Config.NumPautaTurmaProcesso, OpcoesTemp.HoraInicioHoraTermo, False)

        'ordena os dados e separa o que nos interessa 
        Dim result = resultRaw
        ' With ApenasSumariosComFaltaProfessor off, a row is kept when the teacher was absent, or
        ' was present but no summary was made. With it on, only absences are kept. For example, a
        ' lesson taught without a summary appears only in the first mode.
        If result.Count <> 0 Then
            'filtra aqueles dias onde o professor faltou ou nao teve uma aula no horário 
            Dim faltasDocente = If(Not OpcoesTemp.ApenasSumariosComFaltaProfessor, result.Where(Function(x) Not x.ProfessorNaoFaltou Or (x.ProfessorNaoFaltou And Not x.SumarioFeito)), result.Where(Function(x) Not x.ProfessorNaoFaltou))

            If faltasDocente.Count <> 0 Then
                Dim myFormulas = New Relatorios.Alunos.EB098.Formula
                ' Rows are sorted by date, then start time, then subject. ValidaParaEB098 runs on
                ' each row before its fields are copied. LinhaVermelha is set only for rows where
                ' the teacher was absent.
                For Each itemFalta In faltasDocente.OrderBy(Function(x) x.DataSumario).ThenBy(Function(x) x.HoraInicio).ThenBy(Function(x) x.Disciplina)
                    itemFalta.ValidaParaEB098()
                    'adiciona os itens do relatorio 
                    myFormulas.ListaDados.Add(New Relatorios.Alunos.EB098.Formula.Dados With {
                                           .Disciplina = itemFalta.Disciplina,
                                           .Tempo = itemFalta.Tempo,
                                           .DiaSemana = utilService.DaDiaSemana(itemFalta.DataSumario, True),
                                           .Dia = itemFalta.DataSumario.To_ddmmyyyy_ZeroPadded,
                                           .Turma = itemFalta.Ano & " - " & itemFalta.Turma,
                                           .LinhaVermelha = Not itemFalta.ProfessorNaoFaltou
                                           })
                Next
                'adiciona a formula ao relatorio
                myRelatorio.SetToReport(myFormulas)
                ' Each class with matching rows adds its own pages in the chosen format. A class
                ' with no rows, or none passing the filter, adds nothing.
                AddPage(myRelatorio, data.Config.Formato, False)
            End If
        End If
    End Sub

    Private Sub EndPrint()
        ' Runs after the background work and publishes everything added by AddPage. The returned
        ' bytes are exposed through the PDF property.
        _pdf = Publish(_send)
    End Sub

    ''' <summary>
    ''' Carries the dialog options into the task. MySession and MyApp used above come from
    ''' DTOReport.
    ''' </summary>
    Private Class MyData : Inherits DTOReport
        Public Property Config As PrePrintDTO
        Public Property FinalStream As List(Of IO.Stream)
    End Class
End Class
