' Prints the class council meeting minutes report (EB111) for the meeting currently selected in
' ReportingHelper. A click runs Print, which opens a selection dialog filled with the classes
' linked to that meeting. The dialog's callback hands the chosen options to PrePrint, which builds
' the report through the private Print overload and then publishes it. The format and extension
' chosen in the dialog are kept in _tipo and _extensao between those steps, and the published
' bytes end up in _pdf, which the PDF property exposes.
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core.Shared

Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Collections

Imports Relatorios.Alunos
Imports InovarDal.DALIMAGENS

Public Class EB111_T
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB111")
        ButtonToolTip = "Ata da Reunião do Conselho de Turma"
        SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' Passed to Publish; Print(send) overwrites it, otherwise it keeps its last value between
    ''' runs.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds what the last Publish call returned and stays Nothing until a report has been
    ''' published.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property [PDF] As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Set by PrePrint before the report is built, because the private Print overload reads _tipo
    ''' when adding the page.
    ''' </summary>
    Private _tipo As DownloadContentType
    Private _extensao As String
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores send before running the normal flow, so the later Publish call uses this value.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Each value of ReportDataNeeded is added and set to False.
            Dim lista As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each s As Object In System.Enum.GetValues(GetType(ReportDataNeeded))
                lista(CType(s, ReportDataNeeded)) = False
            Next
            Return lista
        End Get
    End Property

    Private Sub Print()
        ' Key 0 means no meeting is selected, so the user is warned and no dialog opens.
        If ReportingHelper.PK_EquipaPedagogicaActa = 0 Then
            MyMsg.W("Não selecionou a convocatória.")
            Exit Sub
        End If

        Dim jSelecao As New JEscolhe_SeparaActaReuniao
        ' The dialog reports nine values; only the first seven are forwarded, in the order
        ' PrePrint declares its parameters.
        jSelecao.SelecionouOpcoes = Sub(a, b, c, d, e, f, g, h, i) PrePrint(a, b, c, d, e, f, g)

        'carregar as turmas
        Dim lPKTurma As List(Of Integer) = (From c In (New EquipaPedagogicaActasTurmaCollection).Where(EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, ReportingHelper.PK_EquipaPedagogicaActa).Load() Select c.Fk_Turma).ToList

        'carregar Form
        jSelecao.PopulateForm(lPKTurma, True)
        jSelecao.ShowDialog()

    End Sub

    Private Sub PrePrint(folhaSeparada As Boolean, comrodape As Boolean, tipo As DownloadContentType, extensao As String, lPKOfertaCurricular As List(Of Integer), comAnexos As Boolean, comDataImpressao As Boolean)
        ' The wait cursor is set before the report is built and published, and reset only after
        ' Publish returns.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        _tipo = tipo
        _extensao = extensao

        ' The report page is added first, so Publish below runs only after the page exists.
        Print(ReportingHelper.PK_EquipaPedagogicaActa, folhaSeparada, comrodape, lPKOfertaCurricular, comAnexos, comDataImpressao)

        _pdf = Publish(_send, _tipo, _extensao, "")

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    Private Sub Print(pkEquipa As Integer, folhaSeparada As Boolean, comrodape As Boolean, lPKOfertaCurricular As List(Of Integer), comAnexos As Boolean, comDataImpressao As Boolean)

        'obter dados
        Dim itemEquipa As New EquipaPedagogicaActa(pkEquipa)

        ' Classes linked to the meeting. The code below takes First of this list, so at least one
        ' class must be linked or an exception is raised.
        Dim lPkTurma As List(Of Integer) = (From c In (New EquipaPedagogicaActasTurmaCollection).Where(EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, pkEquipa).Load() Select c.Fk_Turma).ToList

        Dim lTurmaComAno As New List(Of String)
        Dim lNomeCurso As New List(Of String)
        ' Both lists keep the order of lPkTurma; each course entry reads as the class name, a
        ' dash, then the course name.
        lPkTurma.ForEach(Sub(c)
                             Dim nomeTurma As String = (New InovarServices.EnsinoBasico.TurmaService).DaNomeTurmaComAno(c, False)
                             lTurmaComAno.Add(nomeTurma)
                             lNomeCurso.Add(nomeTurma & " - " & (New CurriculosService).DaNomeCursoDaTurma(c))
                         End Sub)

        Dim v = New InovarServices.GLOBAL_.UtilService()
        Dim pres = New ProfessorServiceNovoLayout()

        'verificar se é turma CEF
        Dim isCEF As Boolean = (New TurmaServiceNovoLayout).VerificaTurmaCEF(lPkTurma.First)
        Dim impressoes As New ImpressoesService
        ' Map 109 rows become the agenda items and map 111 rows become the council members,
        ' filtered by the chosen classes and curricular offers.
        Dim dtMapa109 As DataTable = impressoes.ImprimeMapa109(pkEquipa)
        Dim dt As DataTable = impressoes.ImprimirMapa111(pkEquipa, lPkTurma, lPKOfertaCurricular)

        'impressão
        Dim headerData = ApplicationHelper.GetFromApplication()

        Dim session = SessionHelper.GetFromSession()

        ' A missing minutes number prints as an empty string.
        Dim numeroAta As String = If(itemEquipa.NumeroAta Is Nothing, "", itemEquipa.NumeroAta)

        Dim lFicheirosAselecionar As EquipaPedagogicaAtasFicheiroCollection = (New EquipaPedagogicaAtasFicheiroCollection).Where(EquipaPedagogicaAtasFicheiro.Columns.Fk_EquipaPedagogicaAta, itemEquipa.Pk_EquipaPedagogicaActas).Load

        Dim getNamesAndNumbers As String = ""

        If lFicheirosAselecionar.Count > 0 Then
            If comAnexos Then
                Dim lFaF As List(Of FicheirosEquipaPedagogicaActa) = (New FicheirosEquipaPedagogicaActaCollection).Where(FicheirosEquipaPedagogicaActa.Columns.Pk_FicheirosEquipaPedagogicaActas, SubSonic.Comparison.In, lFicheirosAselecionar.Select(Function(x) x.Fk_FicheirosEquipaPedagogicaActas).Distinct).Load.ToList

                lFaF.OrderBy(Function(x) x.Numero)
                getNamesAndNumbers = String.Join(vbNewLine, lFaF.Select(Function(x) x.Numero & " - " & x.Descricao))
            End If
        End If
        Dim period = session.ConfigTurmaGlobal.GetPeriodoParaAtas(lPkTurma.First, itemEquipa.Data)
        ' Hora is split on ':', so for "14:30" PorExtenso2 spells out "14" and "30", lowercased,
        ' giving "<14 in words> horas e <30 in words> minutos". A value without a colon fails on
        ' index 1.
        Dim hourString = v.PorExtenso2(Split(itemEquipa.Hora, ":")(0)).ToLower & " horas e " & v.PorExtenso2(Split(itemEquipa.Hora, ":")(1)).ToLower & " minutos"

        ' The room is added only when a room key is set and greater than zero, and only if the
        ' lookup returns a non-blank name.
        If itemEquipa.Fk_SalaHasValue AndAlso itemEquipa.Fk_Sala > 0 Then
            Dim sala = Dictionaries.Try(Of Integer, String)(SalasService.HashSalasSimples({itemEquipa.Fk_Sala}), itemEquipa.Fk_Sala, "")
            If Not String.IsNullOrWhiteSpace(sala) Then
                ' hourString always holds the hour text here, so a comma always precedes the room,
                ' e.g. "... minutos, na sala B2".
                hourString += If(hourString = "", "", ",") & " na sala " & sala
            End If
        End If

        Dim report = New EB111_111b.Relatorio(EB111_111b.TipoRelatorio.EB111_111b, "EB111")

        Dim formula As New EB111_111b.Formula() With {
            .Ano = v.PorExtenso2(itemEquipa.Data.Year).ToLower,
            .AnoLetivo = session.AnoLectivo.Texto,
            .AssuntosTratados = itemEquipa.Acta,
            .CargoDireccao = headerData.Escola.TipoOrgaoGestao,
            .DiadoMes = v.PorExtenso2(itemEquipa.Data.Day).ToLower,
            .EmduasPaginas = folhaSeparada,
            .HoraAta = hourString,
            .Mes = v.DaNomeMes(itemEquipa.Data.Month, False),
            .NAta = numeroAta,
            .NomeCurso = String.Join(vbNewLine, lNomeCurso),
            .NomeEscola = headerData.Escola.NomeImpressao,
            .Periodo = period.ToStringPeriodo(False).ToCrystal(True),
            .PresidenteEscola = pres.DaNomeProfessor(itemEquipa.Fk_Presidente),
            .Secretario = pres.DaNomeProfessor(itemEquipa.Fk_Secretario),
            .Turma = String.Join(", ", lTurmaComAno),
            .ListaOT = New List(Of EB111_111b.Formula.OrdemTrabalho)
        }

        For Each r As DataRow In dtMapa109.Rows
            ' Column 0 holds the item number and column 1 its description.
            formula.ListaOT.Add(New EB111_111b.Formula.OrdemTrabalho() With {.NumeroPonto = r(0).ToString(), .DescricaoPonto = r(1).ToString()})
        Next

        formula.ListaMembrosConselhoTurma = New List(Of EB111_111b.Formula.MembroCT)
        For Each r As DataRow In dt.Rows
            ' Column 0 holds the subject and column 1 the teacher.
            formula.ListaMembrosConselhoTurma.Add(New EB111_111b.Formula.MembroCT() With {.Disciplina = r(0).ToString(), .Docente = r(1).ToString()})
        Next

        report.SetToReport(formula)

        ' Uses the format that PrePrint stored in _tipo.
        AddPage(report, _tipo)

    End Sub

End Class
