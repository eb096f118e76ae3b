' Produces a register of lesson summaries per teacher as Crystal Reports PDFs, covering one class
' or many, and delivers them as a download or as a message on the bus. Print copies configuration
' and session values into fields, works out the school-year date range and opens a selection
' dialog; which callback that dialog gets depends on whether the button came from the reports
' menu. The callback stores the chosen teachers, dates and flags, then starts an async task.
' GeraRelatorio renders the PDFs into _ListaPDF, and MostrarPDFGerado then shows the error, a
' warning or the result. These steps share state only through fields, so they must run in that
' order.
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports System.IO
Imports InovarServices.EnsinoBasico
Imports InovarDestaques
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarProfissionalDAL.DAL

''' <summary>
''' Registo de Sumários por Docente
''' </summary>
''' <remarks></remarks>
Public Class P024
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' The button text comes from EscolaService, using the menu name and the fixed "P024" code.
    ''' VeioDoMenuRelatorios later decides whether the report covers every class in
    ''' session.Report.Turmas or only session.Report.FK_Turma.
    ''' </summary>
    Sub New(nomeMenu As String, VeioDoMenuRelatorios As Boolean)
        Me.NomeOriginalBotao = "P024"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P024")
        Me.ButtonToolTip = "Registo de Sumários por Docente"
        _VeioDoMenuRelatorios = VeioDoMenuRelatorios
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Variáveis"

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' True sends the result to the browser with SendFile; False publishes it on the Bus instead.
    ''' It keeps the value from the last Print(send) call.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Sets the delivery mode, then runs the same flow as a button click.
    ''' </summary>
    Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
#End Region

    Public Overridable ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.BASICO}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False, then only Turma and Turmas are switched on.
    ''' Print reads these through session.Report.FK_Turma and session.Report.Turmas.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(e) = False
            Next
            dic.Item(ReportDataNeeded.Turma) = True
            dic.Item(ReportDataNeeded.Turmas) = True
            Return dic
        End Get
    End Property

    ''' <summary>
    ''' Values are copied into fields here because the background GeraRelatorio reads only fields,
    ''' never the session or application objects.
    ''' </summary>
    Private Sub Print()
        Dim session = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication
        _ConfigOrdemNAturalModulos = application.Config_profissional.ConfigOrdemNAturalModulos
        _LogotiposRelatoriosDataTable = application.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = application.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = session.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = application.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = application.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = application.Config_profissional.AnoCurricular123
        _SumariosPorHoraInicioFim = application.Config_profissional.SumariosPorHoraInicioFim
        _ListaTurmas.Clear()

        'devolve o dia minimo e maximo do ano lectivo
        Dim DataDe = CDateMinha("01-09-" & session.AnoLectivoProfissional.AnoLectivoInteiro)
        Dim DataAte = CDateMinha("31-08-" & (session.AnoLectivoProfissional.AnoLectivoInteiro + 1))

        Dim FormEscolherData As New JEscolherDadosP024 With {.Data_Minima = DataDe, .Data_Maxima = DataAte}
        Dim FkProfPorOmiss As Integer = 0
        ' Non-administrators have their own teacher ID preselected; administrators get 0.
        If session.User.E_Administrador = False Then FkProfPorOmiss = session.User.IDProfessor
        ' From the reports menu, every class key in session.Report.Turmas is printed; otherwise
        ' only the currently selected class is printed. Each path wires its own callback.
        If _VeioDoMenuRelatorios Then
            _ListaTurmas = session.Report.Turmas.Keys.ToList
            FormEscolherData.PodeImprimir = AddressOf ImprimeMapa024_MenuRelatorios
        Else
            _ListaTurmas.Add(session.Report.FK_Turma)
            FormEscolherData.PodeImprimir = AddressOf ImprimeMapa024
        End If
        FormEscolherData.PopulateForm(Date.Now.Date, True, True, _ListaTurmas, FkProfPorOmiss)
        FormEscolherData.ShowDialog()
    End Sub

    ''' <summary>
    ''' These services are created once per button and reused for every class and teacher in
    ''' GeraRelatorio.
    ''' </summary>
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Dim _VeioDoMenuRelatorios As Boolean = False

    ''' <summary>
    ''' Dialog callback for the single-class path. It clears PDFs from any earlier run, stores the
    ''' choices for the background task, then starts GeraRelatorio with MostrarPDFGerado as the
    ''' completion step.
    ''' </summary>
    Private Sub ImprimeMapa024(LPksProf As System.Collections.Generic.List(Of Integer), DataDe As Date, DataAte As Date, MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean)
        _ListaPDF.Clear()
        Dim session = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication()
        _ListaFKProfessor = LPksProf
        _DataDe = DataDe
        _DataAte = DataAte
        _MostraDataImpressao = MostraDataImpressao
        _AlunosPorNumeroProcesso = AlunosPorNumeroProcesso
        StartAsyncTask(AddressOf GeraRelatorio, AddressOf MostrarPDFGerado, 300, "", Nothing)

    End Sub

    ''' <summary>
    ''' Callback for the reports-menu path. It stores the same values as ImprimeMapa024; the class
    ''' list it works on was already filled by Print.
    ''' </summary>
    Private Sub ImprimeMapa024_MenuRelatorios(LPksProf As System.Collections.Generic.List(Of Integer), DataDe As Date, DataAte As Date, MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean)
        Dim session = SessionHelper.GetFromSession()
        _ListaPDF.Clear()
        _DataDe = DataDe
        _DataAte = DataAte
        _MostraDataImpressao = MostraDataImpressao
        _AlunosPorNumeroProcesso = AlunosPorNumeroProcesso
        _ListaFKProfessor = LPksProf

        StartAsyncTask(AddressOf GeraRelatorio, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub

    Private _DataDe As Date = Nothing
    Private _DataAte As Date = Nothing
    Private _MostraDataImpressao As Boolean = False
    Private _AlunosPorNumeroProcesso As Boolean = False

    Dim _ErroBarraProgresso As String = ""
    Dim _ListaTurmas As New System.Collections.Generic.List(Of Integer)
    Dim _ListaPDF As New System.Collections.Generic.List(Of Stream)
    Dim _ConfigOrdemNAturalModulos As Boolean = False
    Dim _LogotiposRelatoriosDataTable As New System.Data.DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False
    Dim _AnoCurricular123 As Boolean = False
    Dim _SumariosPorHoraInicioFim As Boolean = False
    Dim _ListaFKProfessor As New System.Collections.Generic.List(Of Integer)
    ''' <summary>
    ''' Runs one query per class and teacher pair. With 3 classes and 2 teachers that is up to 6
    ''' queries, and pairs that return no rows produce no PDF. The first exception stops all
    ''' remaining pairs and its text is kept for MostrarPDFGerado. Finally always marks the task as
    ''' finished, so the completion step runs even after an error.
    ''' </summary>
    Private Sub GeraRelatorio()
        _ErroBarraProgresso = ""
        Try
            For i = 0 To _ListaTurmas.Count - 1
                Dim ds = New DataTable
                Dim fkturma = _ListaTurmas.Item(i)


                For Each fkprofessor As Integer In _ListaFKProfessor
                    ds = ServicoImpressoes.ImprimirSumariosDocente(fkturma, _DataDe, _DataAte, fkprofessor, _ConfigOrdemNAturalModulos, False, True, _AnoCurricular123, _SumariosPorHoraInicioFim, _AlunosPorNumeroProcesso)
                    If ds.Rows.Count = 0 Then Continue For
                    Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(fkturma)
                    Dim report As ReportDocument = Nothing
                    ' The configuration flag chooses between two report templates; both are filled
                    ' with the same data and formulas below.
                    If _SumariosPorHoraInicioFim = False Then
                        report = New P024_Registo_Sumarios_Por_Docente
                    Else
                        report = New P024_RegistoSumariosPorDocenteSemTempo
                    End If
                    ' Using disposes the report once it has been exported; only the exported
                    ' stream is kept in _ListaPDF.
                    Using report
                        report.Database.Tables(0).SetDataSource(ds)

                        'LOGOTIPOS
                        report.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                        report.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                        ' Text values are wrapped in single quotes so Crystal reads them as string
                        ' literals.
                        report.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & FazTexto(_EscolaNomeEscolaImpressao) & "'"
                        report.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & FazTexto(NomeCurso) & "'"
                        report.Subreports.Item(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(fkturma) & "'"
                        report.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"

                        'Licenciamento
                        report.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P024'"
                        report.Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & FazTexto(_LicenciadoNosRelatorios) & "'"
                        report.Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
                        ' The Boolean is assigned to a String property, so it becomes the text
                        ' True or False for the formula.
                        report.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = _MostraLicencaNosRelatorios

                        report.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraDataImpressao").Text = _MostraDataImpressao

                        Dim res1 As Stream = report.ExportToStream(ExportFormatType.PortableDocFormat)
                        If Not res1 Is Nothing Then
                            _ListaPDF.Add(res1)
                        End If
                    End Using
                Next
            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Checks in order: an error message wins over everything, then an empty result gives a
    ''' no-records warning, and only then is anything delivered.
    ''' </summary>
    Private Sub MostrarPDFGerado()

        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        If _ListaPDF.Count = 0 Then
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        If _send Then
            ' A single PDF stream is sent as it is; several are first merged into one document by
            ' Utils.JuntarVariosPDFsNumSo.
            If _ListaPDF.Count = 1 Then
                SendFile(_ListaPDF.Item(0), "Sumarios_Por_Docente.pdf", InovarMais.Core.Shared.DownloadContentType.PDF)
            Else
                SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Sumarios_Por_Docente.pdf", InovarMais.Core.Shared.DownloadContentType.PDF)
            End If
        Else
            If _ListaPDF.Count = 1 Then
                ' The Bus message carries bytes, so the stream is read out with an 8192-byte
                ' buffer.
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _ListaPDF.Item(0).ToByteArray(8192), "Sumarios_Por_Docente", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
            Else
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Sumarios_Por_Docente", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
            End If
        End If

    End Sub

    Dim _pdf As Byte()
    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
End Class
