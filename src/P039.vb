' Builds a class list with student photos as a Crystal Reports document, one report per selected
' class, and also offers a shared function that returns the same layout data for a single class.
' Clicking the button runs Print, which opens a JEscolherDadosP039 dialog whose PodeImprimir
' callback is GeraMapa. GeraMapa captures session and application settings, then runs Gera on an
' ASyncTask, and Finish publishes the result into PDF. Print(send) sets _send before that chain,
' and Finish reads it. Each class with rows also gets a data-protection log of the students whose
' photos were read.
Imports EnsinoBasico.UtilsProfissional
Imports InovarMais.Core.Shared
Imports InovarMais.Core
Imports Relatorios.Alunos.EB019
Imports InovarMais.Core.Extensions.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports EnsinoBasico.Vars
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core.Shared.Forms
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports Gizmox.WebGUI.Forms
Imports EnsinoBasico.SessionHelper
Imports EnsinoBasico.ApplicationHelper
Imports InovarMais.Core.Extensions
Imports EnsinoBasico.JEscolherDadosP039
Imports System.Data.SqlClient
Imports InovarMais.Core.Extensions.Data
Imports MembershipRolesProfiles.RGPD
Imports InovarServices

Public Class P039
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' The caption comes from EscolaService using the menu name and the fixed code "P039". The
    ''' tooltip also serves as the long report name returned by NomeExtensoRelatorio.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P039"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P039")
        ButtonToolTip = "relação de turma (com fotografias)"
        SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' Defaults to True, so a plain click publishes with sending on. Only Print(send) changes it,
    ''' and the value stays for later clicks on the same instance.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' The flag is stored before Print because Finish reads _send only after the dialog and the
    ''' background task complete.
    ''' </summary>
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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


    ''' <summary>
    ''' A new map is built on each read. Every ReportDataNeeded value starts False, then only Turma
    ''' and Turmas are set True, so callers can index any value without a missing-key error.
    ''' </summary>
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _val In [Enum].GetValues(GetType(ReportDataNeeded))
                d(_val) = False
            Next
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Turmas) = True
            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EB09}
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing until Finish runs, then holds whatever Publish returned.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    ''' <summary>
    ''' These services are created per button instance and reused by Gera for every class in a run.
    ''' </summary>
    Private ServicoImpressoes As New ImpressoesService()
    Private ServicoCurso As New CursoService()
    Private ServicoTurma As New TurmaService()

    ''' <summary>
    ''' The dialog does no printing itself. It calls GeraMapa back with the signature choice and the
    ''' download type.
    ''' </summary>
    Private Overloads Sub Print()
        ' Users for whom E_GALMELIO() is true get no dialog and no report.
        If GetFromSession.User.E_INOVAR() Then Exit Sub
        Dim frm As New JEscolherDadosP039()
        frm.PodeImprimir = AddressOf GeraMapa
        frm.ShowDialog()
    End Sub

    Private Sub GeraMapa(MostraAssinaturas As Boolean, _Tipo As DownloadContentType)
        ' The wait cursor set here is restored in Finish, so the two calls must stay paired.
        Me.Cursor = Cursors.WaitCursor
        Dim t As New ASyncTask(300, "", Nothing)
        ' Session and application values are read here, before t.Run, and passed as arguments.
        ' Gera then works only on the values captured at this moment.
        Dim turmas = GetFromSession.Report.Turmas
        Dim anoCurricular123 = GetFromApplication.Config_profissional.AnoCurricular123
        Dim numPautaTurmaProcesso = GetFromApplication.Config_profissional.NumPautaTurmaProcesso
        Dim ordenarPautaAlfabeticamente = GetFromApplication.Config_profissional.OrdenarPautaAlfabeticamente
        Dim logotipos As DataTable = GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable
        Dim nomeImpressao = GetFromApplication.Escola_Profissional.NomeImpressao
        Dim anoLetivoTexto = GetFromSession.AnoLectivoProfissional.AnoLectivoTexto
        Dim licenciado = GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        Dim nomeEmpresa = GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios
        Dim mostraLicenca = GetFromApplication.Config_profissional.MostraLicencaNosRelatorios
        Dim nif = GetFromApplication.Escola_Profissional.NIF


        ' The second lambda calls Finish with the same download type to publish the pages that
        ' Gera added.
        t.Run(Sub() Gera(MostraAssinaturas, _Tipo, turmas, anoCurricular123, numPautaTurmaProcesso,
                         ordenarPautaAlfabeticamente, logotipos, nomeImpressao,
                         anoLetivoTexto, licenciado, nomeEmpresa, mostraLicenca, nif),
              Sub() Finish(_Tipo))
    End Sub

    ''' <summary>
    ''' For each selected class it loads the students, builds the photo grid table and logs
    ''' data-protection access. It optionally fetches signature names, fills a P039_RelacaoTurma and
    ''' appends it with AddPage. Only the dictionary keys (class keys) are used, not the values.
    ''' </summary>
    Private Sub Gera(MostraAssinaturas As Boolean, _Tipo As DownloadContentType, turmas As Dictionary(Of Integer, String),
                     anoCurricular123 As Boolean, numPautaTurmaProcesso As Boolean,
                     ordenarPautaAlfabeticamente As Boolean, logotipos As DataTable,
                     nomeImpressao As String, anoLetivoTexto As String, licenciado As String,
                     nomeEmpresa As String, mostraLicenca As Boolean, nif As String)

        For Each t In turmas
            Dim dt As New DataTable

            Dim pkTurma As Integer = t.Key
            ' anoCurricular123 selects the class-name format. GetDados always passes False
            ' instead.
            Dim NomeTurma = ServicoTurma.DaNomeDaTurma(pkTurma, anoCurricular123)
            Dim listaDirectorTurma = ServicoTurma.DaListaAlunosTurma(pkTurma)

            dt = ServicoImpressoes.ImprimirMapa039(listaDirectorTurma, numPautaTurmaProcesso, ordenarPautaAlfabeticamente)
            ' A class with no rows is skipped, so the classes after it in the dictionary
            ' are still printed. Pages added are published by Finish.
            If dt.Rows.Count = 0 Then Continue For

            ' Logging happens after the empty check, so a class with no rows writes no log.
            ' Distinct removes repeated student keys.
            SaveRGPD(listaDirectorTurma.Select(Function(x) x.FK_Aluno).Distinct.ToList)

            ' When MostraAssinaturas is False these stay empty, and the formula fields still
            ' receive ''.
            Dim Cargo As String = ""
            Dim Delegado As String = ""
            Dim SubDelegado As String = ""

            If MostraAssinaturas Then
                Dim t_ws = New TurmaWebService
                ' Cargo is filled from DaNomeDirectorTurmaTurma, so the report's Cargo field shows
                ' that lookup's result.
                Cargo = t_ws.DaNomeDirectorTurmaTurma(pkTurma, False)
                Delegado = t_ws.GetNomeDelegadoTurma(pkTurma, False)
                SubDelegado = t_ws.GetNomeSubDelegadoTurma(pkTurma, False)
            End If
            Using RelacaoTurma As New P039_RelacaoTurma
                ' lo starts as the shared logo table. Only the resize branch replaces it, with the
                ' table RedimensionaLogosSubReportsProfissional returns.
                Dim lo As DataTable = logotipos
                ' Picture boxes and logos are resized only for the school matched by
                ' IsMELVAREN(nif). Other schools get the logo table unchanged.
                If SingularCases.IsMELVAREN(nif) Then
                    RedimensionaPictureBoxsSubReports(RelacaoTurma)
                    lo = RedimensionaLogosSubReportsProfissional(RelacaoTurma, logotipos, DefaultPictureBoxHeight, DefaultPictureBoxWidth, DefaultPictureBoxHeightPOPH, DefaultPictureBoxWidthPOPH)
                End If
                ' The main table gets the photo grid. Subreport 0 gets the logos plus the school,
                ' course and year-range header fields. Subreport 1 gets the model code and the
                ' licensing footer fields. These indexes depend on the subreport order inside
                ' P039_RelacaoTurma.
                RelacaoTurma.Database.Tables(0).SetDataSource(dt)
                RelacaoTurma.Subreports(0).Database.Tables(0).SetDataSource(lo)
                ' String values are wrapped in single quotes to form Crystal string literals, with
                ' FazTexto applied to most of them first. AnoInicioFim and AnoLectivo are inserted
                ' without FazTexto.
                RelacaoTurma.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(nomeImpressao) & "'"
                RelacaoTurma.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & FazTexto(ServicoCurso.DaNomeCursoPelaTurma(pkTurma)) & "'"
                RelacaoTurma.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(pkTurma) & "'"
                RelacaoTurma.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & anoLetivoTexto & "'"
                RelacaoTurma.DataDefinition.FormulaFields("Turma").Text = "'" & FazTexto(NomeTurma) & "'"
                ' Ano is always empty here, unlike GetDados, which maps the class year.
                RelacaoTurma.DataDefinition.FormulaFields("Ano").Text = "''"
                RelacaoTurma.DataDefinition.FormulaFields("Cargo").Text = "'" & UtilsProfissional.FazTexto(Cargo) & "'"
                RelacaoTurma.DataDefinition.FormulaFields("Delegado").Text = "'" & FazTexto(Delegado) & "'"
                RelacaoTurma.DataDefinition.FormulaFields("SubDelegado").Text = "'" & FazTexto(SubDelegado) & "'"
                ' Concatenating with "" turns the Boolean into True or False text, unquoted, so
                ' the formula sees a Boolean rather than a string.
                RelacaoTurma.DataDefinition.FormulaFields("MostraAssinaturas").Text = MostraAssinaturas & ""
                RelacaoTurma.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P039'"

                RelacaoTurma.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(licenciado) & "'"
                RelacaoTurma.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(nomeEmpresa) & "'"
                RelacaoTurma.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = mostraLicenca & ""

                AddPage(RelacaoTurma, _Tipo)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Builds one RGPD_Log covering all given students. It records "Foto" as the only field
    ''' accessed, the caller's IP, the short and long report names joined by "-", and the current
    ''' user's entity.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
        Dim listaCampos = {"Foto"}.ToList()
        Dim IP = General.GetCallerIP(Me)
        Dim listaEntidades = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)


        Dim listaLogs As New List(Of RGPD_Log)
        Dim texto As String = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio
        listaLogs.Add(RGPD_Helper.BuildLog(IP, texto, listaEntidades, listaCampos, RGPD_Helper.GetEntidadeUtilizador(GetFromSession.User)))
        If listaLogs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(listaLogs)
    End Sub


    ''' <summary>
    ''' Publish runs once, after every class has been processed. _send decides sending and the
    ''' result becomes PDF. The cursor is reset last, pairing with the wait cursor set in GeraMapa.
    ''' </summary>
    Private Sub Finish(_Tipo As DownloadContentType)
        _pdf = Publish(_send, _Tipo, "", "", True, "")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the same photo grid as Gera for one class but returns plain data: a Construtor
    ''' header, one Formula per DataTable row, and the student keys for logging. It writes no log
    ''' itself and reads no session or application state.
    ''' </summary>
    Public Shared Function GetDados(pkTurma As Integer, nomeReduzido As String, textoAnoLectivo As String,
                                    NumPautaTurmaProcesso As Boolean, OrdenarPautaAlfabeticamente As Boolean) As Dados
        ' The same text fills both CargoAssinatura and Cargo below.
        Dim cargoAssinatura = "O(A) Diretor de Turma"

        Dim _servTurma = New TurmaService()
        Dim Ano = ""
        Dim aT = _servTurma.DaAnoDaTurmas(pkTurma)
        ' Example: DaAnoDaTurmas returning 15 gives Ano "2(11)". Any value other than 14, 15 or 16
        ' leaves Ano as "".
        Select Case aT
            Case 14
                Ano = "1(10)"
            Case 15
                Ano = "2(11)"
            Case 16
                Ano = "3(12)"
        End Select
        Dim Representantes = InovarServices.GLOBAL_.Profissional.ProfisionalService.DaDelegadosERepresentantesPais(pkTurma)
        ' FirstOrDefault takes the first flagged student. When none is flagged, the field becomes
        ' "" in the constructor below.
        Dim Delegado = Representantes.FirstOrDefault(Function(x) x.E_Delegado)
        Dim SubDelegado = Representantes.FirstOrDefault(Function(x) x.E_SubDelegado)

        ' Only the first entry of DaDadosDirectorTurma is used. A class with no director
        ' gets "".
        Dim ConstrutorEB019 As New Construtor With {.IDRelatorio = nomeReduzido,
                                                    .Escola = _servTurma.GetEscolaDaTurma(pkTurma),
                                                    .AnoLetivo = textoAnoLectivo,
                                                    .Turma = _servTurma.DaNomeDaTurma(pkTurma, False),
                                                    .CargoAssinatura = cargoAssinatura,
                                                    .Cargo = cargoAssinatura,
                                                    .Delegado = If(Delegado Is Nothing, "", Delegado.NomeAluno),
                                                    .DiretorTurma = If(_servTurma.DaDadosDirectorTurma(pkTurma).Select(Function(x) x.Nome).FirstOrDefault(), ""),
                                                    .SubDelegado = If(SubDelegado Is Nothing, "", SubDelegado.NomeAluno),
                                                    .Ano = Ano}

        Dim ListaAlunos = _servTurma.DaListaAlunosTurma(pkTurma)
        ' Each row carries six student slots, with columns suffixed _1 to _6, copied slot by slot
        ' into one Formula.
        Dim dt = New ImpressoesService().ImprimirMapa039(ListaAlunos, NumPautaTurmaProcesso, OrdenarPautaAlfabeticamente)
        Dim Formulas As New List(Of Relatorios.Alunos.EB019.Formula)
        For Each r As DataRow In dt.Rows
            Dim aFormula As New Relatorios.Alunos.EB019.Formula
            ' Number slots fall back to 0, the default given to Try.
            aFormula.NumAluno_1 = r.Try("NumAluno_1", 0)
            aFormula.NumAluno_2 = r.Try("NumAluno_2", 0)
            aFormula.NumAluno_3 = r.Try("NumAluno_3", 0)
            aFormula.NumAluno_4 = r.Try("NumAluno_4", 0)
            aFormula.NumAluno_5 = r.Try("NumAluno_5", 0)
            aFormula.NumAluno_6 = r.Try("NumAluno_6", 0)

            ' Photos fall back to an empty byte array rather than Nothing, so ToImage is always
            ' called on an array.
            Dim img1 = r.Try(Of Byte())("Foto_1", New Byte() {})
            Dim img2 = r.Try(Of Byte())("Foto_2", New Byte() {})
            Dim img3 = r.Try(Of Byte())("Foto_3", New Byte() {})
            Dim img4 = r.Try(Of Byte())("Foto_4", New Byte() {})
            Dim img5 = r.Try(Of Byte())("Foto_5", New Byte() {})
            Dim img6 = r.Try(Of Byte())("Foto_6", New Byte() {})

            aFormula.Foto_1 = img1.ToImage
            aFormula.Foto_2 = img2.ToImage
            aFormula.Foto_3 = img3.ToImage
            aFormula.Foto_4 = img4.ToImage
            aFormula.Foto_5 = img5.ToImage
            aFormula.Foto_6 = img6.ToImage

            ' Names and situations call Try without a default, unlike the number and photo slots.
            aFormula.NomeAluno_1 = r.Try("NomeAluno_1")
            aFormula.NomeAluno_2 = r.Try("NomeAluno_2")
            aFormula.NomeAluno_3 = r.Try("NomeAluno_3")
            aFormula.NomeAluno_4 = r.Try("NomeAluno_4")
            aFormula.NomeAluno_5 = r.Try("NomeAluno_5")
            aFormula.NomeAluno_6 = r.Try("NomeAluno_6")
            aFormula.SituacaoAluno_1 = r.Try("SituacaoAluno_1")
            aFormula.SituacaoAluno_2 = r.Try("SituacaoAluno_2")
            aFormula.SituacaoAluno_3 = r.Try("SituacaoAluno_3")
            aFormula.SituacaoAluno_4 = r.Try("SituacaoAluno_4")
            aFormula.SituacaoAluno_5 = r.Try("SituacaoAluno_5")
            aFormula.SituacaoAluno_6 = r.Try("SituacaoAluno_6")

            Formulas.Add(aFormula)
        Next
        ' IdsAlunosRGPD has no Distinct, unlike SaveRGPD, so any repeated key from
        ' DaListaAlunosTurma is kept.
        Return New Dados() With {.Construtor = ConstrutorEB019,
                                 .DadosReport = Formulas,
                                 .IdsAlunosRGPD = ListaAlunos.Select(Function(x) x.FK_Aluno).ToList}
    End Function

    ''' <summary>
    ''' Holds what GetDados returns for one class: the header, the per-row formulas and the student
    ''' keys.
    ''' </summary>
    Public Class Dados

        Public Property Construtor As Construtor
        Public Property DadosReport As List(Of Relatorios.Alunos.EB019.Formula)
        Public Property IdsAlunosRGPD As List(Of Integer)
    End Class

End Class
