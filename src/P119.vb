' Produces enrolment forms for professional courses, one report per student, merged into a single
' PDF. Print checks the user and then, depending on whether the button came from the reports menu,
' either requires a class and selected enrolments or takes the session's single student. It then
' opens a dialog whose PodeImprimir callback is ImprimeMapa. ImprimeMapa copies school settings
' and dialog choices into fields, builds the list of student ids and starts an async task in which
' GeraMapa logs access to personal data, fetches one table per document and renders each through
' GeraRelatorio. MostraResultados then shows any error or delivers the merged file, downloading it
' or publishing it on the bus according to _send.
Imports InovarDAL
Imports InovarDestaques
Imports System.IO
Imports Relatorios.Profissional
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions.UI

Public Class P119
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' True downloads the result and False publishes it on the bus. Print(send) sets it, and
    ''' MostraResultados sets it back to True.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Set once in the constructor. It chooses between several students taken from the session's
    ''' enrolments and a single student.
    ''' </summary>
    Private _veioDoMenuRelatorios As Boolean = False
    ''' <summary>
    ''' Holds the class ids chosen in the dialog, which are passed with the student ids to the
    ''' service that builds the tables.
    ''' </summary>
    Private _LIDturma As New List(Of Integer)
    Private _ListaIdsAlunos As New List(Of Integer)
    ''' <summary>
    ''' Holds the single student id used outside the reports menu. Zero stands for a new student
    ''' with no record.
    ''' </summary>
    Private _FKAluno As Integer = 0
    Private _IDTurma As Integer = 0
    Private _ListaPDF As New List(Of Stream)
    Private _IDDaEscola As Integer = 0
    ''' <summary>
    ''' These three fields hold X when the matching year was ticked in the dialog, otherwise an
    ''' empty string.
    ''' </summary>
    Private _Turma10 As String = ""
    Private _Turma11 As String = ""
    Private _Turma12 As String = ""
    Private _AnoLetivo As String = ""
    Private _NovoAluno As Boolean = False
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _LocalidadeImpressao As String = ""
    ''' <summary>
    ''' The caller's IP is captured before the async task starts and is written into the
    ''' personal-data access log.
    ''' </summary>
    Private _IP As String = ""
    ''' <summary>
    ''' Holds the full exception text from GeraMapa. When it is non-empty, MostraResultados shows
    ''' the error dialog.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Public Sub New(nomeMenu As String, veioDoMenuRelatorios As Boolean)
        MyBase.New()

        NomeOriginalBotao = "P119"
        ButtonToolTip = "Boletim de matricula"
        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        _veioDoMenuRelatorios = veioDoMenuRelatorios

        ' A button click runs the parameterless Print with _send at its current value.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Lets an external caller choose bus delivery before the normal flow starts.
        _send = send

        Print()
    End Sub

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

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As Integer In [Enum].GetValues(GetType(ReportDataNeeded))      'Começa por preencher o dicionário com todos os dados a falso
                dict(val) = False
            Next

            ' Only Aluno and Turma are requested; every other ReportDataNeeded value stays False.
            dict(ReportDataNeeded.Aluno) = True
            dict(ReportDataNeeded.Turma) = True
            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        ' When the session user's E_INOVAR flag is true, Print returns at once, before any message
        ' or dialog.
        Dim h2 = SessionHelper.GetFromSession()
        ' Users with E_GALMELIO set get nothing; the method returns without a message.
        If h2.User.E_INOVAR Then Exit Sub
        Dim h = ApplicationHelper.GetFromApplication()

        ' From the reports menu, a class and at least one enrolment must be chosen. Otherwise the
        ' session's student id is kept, even when zero, and checked after the dialog.
        If _veioDoMenuRelatorios Then
            _IDTurma = h2.Report.FK_Turma
            If _IDTurma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Return
            End If

            If h2.Report.Matriculas.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno, "Impressões")
                Return
            End If
        Else
            _FKAluno = h2.Report.FK_Aluno
        End If

        ' The dialog calls ImprimeMapa with the school year, the ticked years, the new-student
        ' flag and the chosen classes.
        Dim f As New JEscolherDadosP119
        f.PopulateForm()
        f.PodeImprimir = AddressOf ImprimeMapa
        f.ShowDialog()
    End Sub

    Private Sub ImprimeMapa(ByVal AnoLetivo As String, ByVal Ano10 As Boolean, ByVal Ano11 As Boolean, ByVal Ano12 As Boolean, ByVal NovoAluno As Boolean, ByVal ListaTurmas As List(Of Integer))
        Dim Session = SessionHelper.GetFromSession()
        Dim E = ApplicationHelper.GetFromApplication()
        _IDDaEscola = E.Escola.ID
        _LogotiposRelatoriosDataTable = E.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = E.Escola_Profissional.NomeImpressao
        _LicenciadoNosRelatorios = E.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = E.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = E.Config_profissional.MostraLicencaNosRelatorios
        _LocalidadeImpressao = E.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        _AnoLetivo = AnoLetivo
        ' For example, ticking only the eleventh year gives Turma10 empty, Turma11 X and Turma12
        ' empty.
        _Turma10 = If(Ano10, "X", "")
        _Turma11 = If(Ano11, "X", "")
        _Turma12 = If(Ano12, "X", "")
        _NovoAluno = NovoAluno
        _LIDturma = ListaTurmas

        ' Clearing the shared list keeps streams from a previous run out of this one.
        _ListaPDF.Clear()
        _IP = General.GetCallerIP(Me)

        If _veioDoMenuRelatorios Then
            ' Matriculas can map several entries to the same student, so Distinct keeps one id for
            ' each. An empty result stops here.
            _ListaIdsAlunos = Session.Report.Matriculas.Values.Distinct.ToList
            If _ListaIdsAlunos.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno, "Impressões")
                Return
            End If
        Else
            ' A new student forces the id to 0, giving the one-element list {0}. Without that
            ' flag, a zero id means no student was chosen, and nothing is printed.
            If _NovoAluno Then _FKAluno = 0
            If _NovoAluno = False And _FKAluno = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno, "Impressões")
                Return
            End If

            _ListaIdsAlunos = New List(Of Integer) From {_FKAluno}
        End If

        ' GeraMapa is the task body and MostraResultados its completion handler.
        MyBase.StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultados, 300, "", Nothing)
    End Sub

    Private Sub GeraMapa()
        _ErroBarraProgresso = ""

        Try
            ' The access log is written before any data is read, using the same id list.
            SaveRGPD(_ListaIdsAlunos)

            ' The service returns one table per document to print. Each table becomes a separate
            ' stream, in the order given.
            Dim tabelas = InovarServices.Profissional.P119.Imprimir_P119(_ListaIdsAlunos, _LIDturma)
            For i = 0 To tabelas.Count - 1
                Dim print As Stream = GeraRelatorio(tabelas(i))
                ' GeraRelatorio returns Nothing for an empty table, which is skipped here.
                If print IsNot Nothing Then
                    _ListaPDF.Add(print)
                End If
            Next
        Catch ex As Exception
            ' Any failure ends the loop. ToString keeps the type, message and stack trace for the
            ' error dialog.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' This runs whether or not an exception occurred, so the task is always marked
            ' finished.
            MyBase.SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Function GeraRelatorio(dt As DataTable) As Stream
        Dim impdocument As Stream = Nothing
        ' An empty table yields no document, which also avoids reading row 0 below.
        If dt.Rows.Count = 0 Then Return impdocument

        ' Personal fields come from the first row only and are set as formulas, while the whole
        ' table is also bound as the report's data source.
        Dim AgregadoF As String = dt.Rows(0).Try(Of String)("NomeAluno", "")
        Dim moradaF As String = dt.Rows(0).Try(Of String)("MoradaAluno", "")
        Dim PostalF As String = dt.Rows(0).Try(Of String)("CodigoPostal", "")
        Dim TelefoneF As String = dt.Rows(0).Try(Of String)("Telefone", "")
        Dim emailF As String = dt.Rows(0).Try(Of String)("Email", "")
        ' For a new student the previous-school field is left blank; otherwise it shows this
        ' school's print name.
        Dim EscolaProcedente As String = If(_NovoAluno, "", _EscolaNomeEscolaImpressao)
        Dim EncarregadoEducacao As String = dt.Rows(0).Try(Of String)("NomeEE", "")
        Dim TelefoneEE As String = dt.Rows(0).Try(Of String)("TelefoneEE", "")

        Using cr As New P119_BoletimMatriculaCursosProfissionais
            cr.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            cr.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            cr.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) + "'"

            ' The main report reads this table itself, while the subreports use the logo table
            ' bound just above.
            cr.Database.Tables(0).SetDataSource(dt)

            ' Values are quoted so each formula is a string literal. The year marks and school
            ' year are inserted without FazTexto.
            cr.DataDefinition.FormulaFields("AnoLectivo").Text = "'" + _AnoLetivo + "'"
            cr.DataDefinition.FormulaFields("Turma10").Text = "'" + _Turma10 + "'"
            cr.DataDefinition.FormulaFields("Turma11").Text = "'" + _Turma11 + "'"
            cr.DataDefinition.FormulaFields("Turma12").Text = "'" + _Turma12 + "'"

            cr.DataDefinition.FormulaFields("LocalidadeImpressao").Text = "'" + UtilsProfissional.FazTexto(_LocalidadeImpressao) + "'"

            cr.DataDefinition.FormulaFields("Nome").Text = "'" + UtilsProfissional.FazTexto(AgregadoF) + "'"
            cr.DataDefinition.FormulaFields("Morada").Text = "'" + UtilsProfissional.FazTexto(moradaF) + "'"
            cr.DataDefinition.FormulaFields("CodigoPostal").Text = "'" + UtilsProfissional.FazTexto(PostalF) + "'"
            cr.DataDefinition.FormulaFields("Telefone").Text = "'" + UtilsProfissional.FazTexto(TelefoneF) + "'"
            cr.DataDefinition.FormulaFields("Email").Text = "'" + UtilsProfissional.FazTexto(emailF) + "'"

            cr.DataDefinition.FormulaFields("UltimaEscola").Text = "'" + UtilsProfissional.FazTexto(EscolaProcedente) + "'"
            cr.DataDefinition.FormulaFields("EncarregadoEducacao").Text = "'" + UtilsProfissional.FazTexto(EncarregadoEducacao) + "'"
            cr.DataDefinition.FormulaFields("TelefoneEE").Text = "'" + UtilsProfissional.FazTexto(TelefoneEE) + "'"

            ' DADOS DO RODAPÉ
            cr.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P119'"
            cr.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) + "'"
            cr.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" + UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) + "'"
            ' The Boolean concatenated with an empty string gives an unquoted True or False, which
            ' is read as a Boolean literal.
            cr.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

            ' The export is always PDF; this report has no Word option.
            impdocument = cr.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat)
        End Using

        Return impdocument
    End Function

    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            ' Errors are shown in a dedicated dialog holding the full exception text, and no file
            ' is produced.
            Dim jerros As New JErrosProgressBar With {
                .Erro = _ErroBarraProgresso
            }
            jerros.PopulateForm()
            jerros.ShowDialog()
        Else
            If _ListaPDF.Count = 0 Then
                Cursor = Gizmox.WebGUI.Forms.Cursors.Default
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Else
                Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
                ' The plural file name is used on the reports-menu path, which can cover several
                ' students.
                Dim nome = If(_veioDoMenuRelatorios, "Boletins de Matricula", "Boletim de Matricula")
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
                If _send Then MyBase.SendFile(_pdf, nome & ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, nome, ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
                Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            End If
        End If
        ' Restored so the next button click downloads again.
        _send = True
    End Sub

    Private Sub SaveRGPD(lFKAlunos As List(Of Integer))
        ' No log is written for an empty list, or for the single id 0 used for a new student.
        If lFKAlunos.Count = 0 OrElse (lFKAlunos.Count = 1 AndAlso lFKAlunos.FirstOrDefault = 0) Then Exit Sub

        ' These are the labels of the personal fields this report prints, recorded in the access
        ' log.
        Dim dadosSensiveis = {"Nome", "Telefone", "Email", "Morada", "Código Postal",
            "Nome (EE)", "Telefone (EE)"}.ToList

        Dim rgpdLogsEntidade As List(Of MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(lFKAlunos)

        Dim logs As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)
        ' The report name joins the short and long names with a dash, for example P119-Boletim de
        ' matricula when the short name is the code itself.
        Dim nomeReport As String = String.Concat(NomeReduzidoRelatorio, "-", NomeExtensoRelatorio)
        ' One log entry covers all listed students and records the caller's IP and the session
        ' user.
        logs.Add(RGPD_Helper.BuildLog(_IP, nomeReport, rgpdLogsEntidade, dadosSensiveis, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        ' Saving starts on a separate task and is not awaited, so GeraMapa continues at once, and
        ' an exception in the save does not reach GeraMapa's Catch.
        If logs.Any Then Task.Factory.StartNew(Sub() InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(logs))
    End Sub

End Class
