' Builds one report page per CEdu record and publishes them as a single output. Print(registos)
' stores the records in _registos and opens the pre-print dialog, which calls GenerateReport with
' the chosen options. GenerateReport groups the records by form so each form is loaded once. For
' each record it then builds header data, the answer lines and two closing-state lines, and adds a
' page. The published bytes are kept in _pdf and exposed through PDF, and _send decides what
' Publish is told.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms
Imports InovarDal.QuestionariosCommonObjects
Imports InovarServices
Imports InovarServices.CEdu
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions
Imports System.Linq

Public Class CEdu001
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "CEdu")
        ButtonToolTip = "CEdu"
        ' A click runs the parameterless Print, which opens the dialog with the PDF and Excel
        ' choices.
        SetActionToPrintClick(AddressOf Print)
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


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array: the button declares no teaching level.
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Built fresh on every read, with each ReportDataNeeded value mapped to False.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each i As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                d(CType(i, ReportDataNeeded)) = False
            Next
            Return d
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True; only Print(send) changes it, and PublishReport passes it to Publish.
    ''' </summary>
    Dim _send As Boolean = True
    Dim _pdf As Byte()


    Private Sub Print()
        PrePrint.Open(AddressOf GenerateReport, PrePrint.Opcao.PDF_Excel)
    End Sub

    ''' <summary>
    ''' Starts empty, so a print started without Print(registos) adds no pages but still publishes.
    ''' </summary>
    Dim _registos As New List(Of CEdu_Registo)

    Public Sub Print(registos As List(Of CEdu_Registo))
        _registos = registos

        ' This path offers PDF and DOC, unlike the click path, which offers PDF and Excel.
        PrePrint.Open(AddressOf GenerateReport, PrePrint.Opcao.PDF_DOC)
    End Sub

    Public Sub GenerateReport(opcoes As PrePrintDTO)
        '' Agrupar os registos por formulario
        '' para minimizar as queries à base de dados em que 
        '' carregamos por formulario necessário
        '' depois só carregamos por registo
        Dim d = _registos.GroupBy(Function(x) x.IDFormulario).ToDictionary(Function(x) x.Key, Function(z) z.ToList())

        For Each fkey In d
            Dim formulario = CEdu_QuestionarioService.Load(fkey.Key, False)

            ' Records whose form does not load are skipped and get no page.
            If (formulario Is Nothing) Then Continue For

            For Each registo In fkey.Value
                Dim dados_campos = GetDadosRespostas(registo, formulario)
                ' The two closing-state lines are appended after the answer lines, with Ordem 200
                ' and 201.
                dados_campos.AddRange(GetDadosFinais(registo))

                Dim dados = GetDados(registo)
                ' Each report object is disposed as soon as its page has been added.
                Using report = New Relatorios.Alunos.CEdu_Registo.Relatorio()
                    report.SetToReport(dados, dados_campos)
                    AddPage(report, opcoes.Formato, False)
                End Using
            Next
        Next

        ' Runs once after all groups, even when no page was added.
        PublishReport(opcoes)
    End Sub

    Private Function GetDados(registo As CEdu_Registo) As List(Of Relatorios.Alunos.CEdu_Registo.Formula)
        Dim lista As New List(Of Relatorios.Alunos.CEdu_Registo.Formula)

        Dim img = New ImpressoesService().DaFotoAluno(registo.Aluno.IdAluno)
        ' The period is looked up from the school year and the record's date with its time
        ' dropped.
        Dim periodo = (New AnoLectivoService).DaPeriodo(registo.AnoLectivo, registo.Data.Date)
        Dim dados = New Relatorios.Alunos.CEdu_Registo.Formula() With {
            .IDRelatorio = "CEdu",
            .AlunoProcesso = registo.Aluno.Processo,
            .AlunoNome = registo.Aluno.NomeAluno,
            .AlunoFoto = img.ToImage(),
            .Data = registo.Data,
            .EncaminhadoPorDocente = registo.EncaminhadoPor = CEdu_EncaminhadoPor.Docente,
            .EncaminhamentoTipo = registo.EncaminhadoPor.GetDescription(),
            .NumeroRegisto = CInt(registo.NumeroRegisto.ToString()),
            .TempoLetivo = registo.TempoLectivo.Formatado,
            .Turma = registo.Turma.Nome,
            .AnoLetivo = "{0}/{1}".FormatWith(registo.AnoLectivo, registo.AnoLectivo + 1),
            .Periodo = periodo
        }

        ' Teacher referrals carry the subject and the teacher's name; any other referral carries
        ' the direction type and its free-text note.
        If registo.EncaminhadoPor = CEdu_EncaminhadoPor.Docente Then
            dados.EncaminhamentoDisciplina = registo.Disciplina
            dados.EncaminhamentoDocente = registo.GetNomeInterveniente(QTipoUtilizador.Professor)
        Else
            dados.EncaminhamentoDirecaoTipo = registo.TipoEncaminhamentoDirecao.ToString()
            dados.EncaminhamentoDirecaoObs = registo.TipoEncaminhamentoDirecao_Outro
        End If

        ' Psychologists, external entities, adult students and EE are always listed. Professors
        ' are listed only for teacher referrals, because AndAlso binds tighter than OrElse. The
        ' list is sorted by Tipo.
        dados.Intervenientes = (From i In registo.Intervenientes.OrderBy(Function(x) x.Tipo) Where i.Tipo = QTipoUtilizador.Psicologo OrElse i.Tipo = QTipoUtilizador.Entidade_Externa OrElse i.Tipo = QTipoUtilizador.Alunos_Adultos OrElse i.Tipo = QTipoUtilizador.EE OrElse registo.EncaminhadoPor = CEdu_EncaminhadoPor.Docente AndAlso i.Tipo = QTipoUtilizador.Professor
            Select New Relatorios.Alunos.CEdu_Registo.Interveniente() With {
                .Nome = i.Nome,
                .Tipo = i.Tipo.GetDescription()
                }).ToList()

        lista.Add(dados)

        Return lista
    End Function

    Private Function GetDadosRespostas(registo As CEdu_Registo, formulario As CEdu_Formulario) As List(Of Relatorios.Alunos.CEdu_Registo_SubPerguntas.Formula)
        ' The Ordem value is the question, section and question orders joined as digits and then
        ' parsed, so orders 1, 2 and 3 give 123. Lines are sorted by each of the three orders in turn.
        Dim campos = From q In formulario.Questionarios From s In q.Seccoes From p In s.Perguntas Select q.Titulo, seccaoQuestionario = s.Nome, pergunta = p, ordem = Utils.CInteger(q.Ordem.ToString() + s.Ordem.ToString() + p.Ordem.ToString(), 0), ordemQ = Utils.CInteger(q.Ordem.ToString(), 0), ordemS = Utils.CInteger(s.Ordem.ToString(), 0), ordemP = Utils.CInteger(p.Ordem.ToString(), 0)

        ' Each answer is joined to its question by ID. Answers whose key matches no question in
        ' the loaded form are dropped, and each one that matches becomes one line.
        Dim lista = (From s In registo.Seccoes, re In s.Respostas
            Join a In campos On re.Key Equals a.pergunta.ID
            Order By a.ordemQ, a.ordemS, a.ordemP
            Select New Relatorios.Alunos.CEdu_Registo_SubPerguntas.Formula With {
                .SeccaoQuestionario = a.Titulo,
                .SeccaoPergunta = a.seccaoQuestionario,
                .Pergunta = a.pergunta.Texto,
                .Resposta = GetTextoRespostas(re.Value, a.pergunta.TipoDeResposta, registo),
                .Ordem = a.ordem
                    })

        Return lista.ToList()
    End Function

    Private Function GetDadosFinais(registo As CEdu_Registo) As List(Of Relatorios.Alunos.CEdu_Registo_SubPerguntas.Formula)
        Dim lista As New List(Of Relatorios.Alunos.CEdu_Registo_SubPerguntas.Formula)

        ' These Ordem values are fixed. Answer lines can go above them: orders 2, 1 and 1 give
        ' 211.
        Dim fase_atual = New Relatorios.Alunos.CEdu_Registo_SubPerguntas.Formula() With {
            .SeccaoQuestionario = "Estado atual",
            .SeccaoPergunta = "Fase atual",
            .Pergunta = "",
            .Resposta = registo.SeccaoAtual,
            .Ordem = 200
        }

        Dim encerrado = New Relatorios.Alunos.CEdu_Registo_SubPerguntas.Formula() With {
            .SeccaoQuestionario = "Estado atual",
            .SeccaoPergunta = "Encerrado",
            .Pergunta = "",
            .Resposta = IIf(registo.Encerrado, "Sim", "Não"),
            .Ordem = 201
        }

        lista.Add(fase_atual)
        lista.Add(encerrado)
        Return lista
    End Function

    Private Function GetTextoRespostas(respostas As List(Of QResposta), tipoResposta As QTipoDeResposta, registo As CEdu_Registo) As String
        ' Multiple answers are turned into one text by the service, separated by
        ' Environment.NewLine.
        Return CEdu_Service.GetTextoRespostas(respostas, tipoResposta, registo, Environment.NewLine)
    End Function

    Private Sub PublishReport(opcoes As PrePrintDTO)
        ' Overwrites any earlier result, so PDF holds only the latest publish.
        _pdf = Publish(_send, opcoes)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

End Class
