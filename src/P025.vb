' Produces an annual report of the hours teachers taught, one document per class, exported through
' Crystal Reports as PDF or Excel. Print opens a dialog, and its callback VerificaImprimirEmWord
' copies configuration and session values into fields, builds the class list and starts an async
' task. GeraMapa exports a document for each class that has data into _ListaPDF and keeps the text
' of any exception. MostrarPDFGerado then reports the error or empty result, or builds _pdf as a
' merged PDF or a zip of spreadsheets and sends or publishes it. Every path through
' MostrarPDFGerado resets _send to True.
Imports InovarServices.EnsinoBasico
Imports InovarDestaques
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System
Imports System.IO
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

''' <summary>
''' Relação de Horas Leccionadas pelos Docentes - Anual
''' </summary>
''' <remarks></remarks>
Public Class P025
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Variaveis"

    ''' <summary>
    ''' The button text is resolved through EscolaService from the menu name and the fixed "P025"
    ''' code.
    ''' </summary>
    Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P025"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P025")
        Me.ButtonToolTip = "Relação de Horas Leccionadas pelos Docentes - Anual"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Chooses SendFile (True) or a Bus message (False). MostrarPDFGerado sets it back to True at
    ''' each of its exits, so only one run uses a False value.
    ''' </summary>
    Private _send As Boolean = True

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

    Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
#End Region
    ''' <summary>
    ''' Nothing is requested from the caller: every entry is False, because the class list is built
    ''' inside VerificaImprimirEmWord.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(e) = False
            Next

            Return dic
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.BASICO}
        End Get
    End Property

    ''' <summary>
    ''' The dialog returns two flags, meaning all classes and Excel format; nothing is printed until
    ''' it calls back.
    ''' </summary>
    Private Sub Print()
        Dim FormEscolherData As New JEscolherDadosP025
        FormEscolherData.PodeImprimir = AddressOf VerificaImprimirEmWord
        FormEscolherData.ShowDialog()
    End Sub
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    ''' <summary>
    ''' Read fresh for each run and passed to the hours query along with each class.
    ''' </summary>
    Dim _GetValorFormulaParaMinutosTempoLectivo As Double = 0.0
    Dim _LogotiposRelatoriosDataTable As New System.Data.DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = True
    Dim _FormatoExcel As Boolean = False
    Dim _LTurmas As New System.Collections.Generic.List(Of Integer)

    Dim _ListaPDF As New System.Collections.Generic.List(Of Stream)
    Dim _AnoCurricular123 As Boolean = False
    Dim _SumariosPorInicioFim As Boolean = False

    Private _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' ImpExcel chooses Excel over PDF. TodasTurmas chooses between all current classes and the
    ''' single selected one. Both lists are cleared first so results from a previous run never mix
    ''' in.
    ''' </summary>
    Private Sub VerificaImprimirEmWord(ByVal TodasTurmas As Boolean, ByVal ImpExcel As Boolean)
        Dim session = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication
        _FormatoExcel = ImpExcel
        _GetValorFormulaParaMinutosTempoLectivo = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()
        _LogotiposRelatoriosDataTable = application.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = application.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = session.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = application.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = application.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = application.Config_profissional.AnoCurricular123
        _SumariosPorInicioFim = application.Config_profissional.SumariosPorHoraInicioFim
        _LTurmas.Clear()
        _ListaPDF.Clear()

        If TodasTurmas Then
            ' Each course record holds up to three yearly classes. Select Case True takes the
            ' first one whose year text equals the current school year. For example, a match on
            ' Ano2Texto adds PK_Turma2. A course with no match adds nothing.
            For Each temp As InovarProfissionalDAL.DALDTOs.DTOCursosOferecidos In ServicoCurso.PreencheCursosDisponiveis(session.AnoLectivoProfissional.AnoLectivoInteiro, application.Escola.ID, 2, application.Config_profissional.AnoCurricular123)
                Select Case True
                    Case temp.Ano1Texto = session.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(temp.PK_Turma1)
                    Case temp.Ano2Texto = session.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(temp.PK_Turma2)
                    Case temp.Ano3Texto = session.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(temp.PK_Turma3)
                End Select
            Next
        Else
            ' Apenas a turma que esta selecionada
            Dim fkturma = session.ReportProfissional.GetIdTurmaPeloAnoLetivo(session.AnoLectivoProfissional.AnoLectivoTexto)
            ' Only a positive ID is added; otherwise the list stays empty and the user ends up
            ' with the no-records warning.
            If fkturma > 0 Then _LTurmas.Add(fkturma)
        End If

        StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)

    End Sub

    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            ' Classes whose query returns no rows are skipped, so _ListaPDF may end up shorter
            ' than _LTurmas.
            For i = 0 To _LTurmas.Count - 1
                Dim fkturma = _LTurmas.Item(i)
                Dim NomeTurma = ServicoTurma.DaNomeDaTurma(fkturma, _AnoCurricular123)
                Dim ds = ServicoImpressoes.ImprimirRelacaoHorasDocentesAnual(fkturma, _GetValorFormulaParaMinutosTempoLectivo, _SumariosPorInicioFim)
                If ds.Rows.Count = 0 Then Continue For
                Dim res1 As Stream = Nothing
                Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(fkturma)
                Using Report As New P025_Relacao_Horas_Leccionadas_Docentes_Anual
                    Report.Database.Tables(0).SetDataSource(ds)

                    'LOGOTIPOS
                    Report.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    Report.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                    'escola e ano lectivo
                    Report.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & FazTexto(_EscolaNomeEscolaImpressao) & "'"
                    Report.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & FazTexto(NomeCurso) & "'"
                    Report.Subreports.Item(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(fkturma) & "'"

                    Report.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" & FazTexto(NomeTurma) & "'"
                    Report.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"

                    ' Gives the template the chosen output format as the text True or False.
                    Report.DataDefinition.FormulaFields.Item("RelatorioExcel").Text = _FormatoExcel

                    'Licenciamento
                    Report.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P025'"
                    Report.Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & FazTexto(_LicenciadoNosRelatorios) & "'"
                    Report.Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
                    Report.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = _MostraLicencaNosRelatorios

                    ' The same report object is exported as either Excel or PDF. Despite its name,
                    ' _ListaPDF holds whichever format was produced.
                    If _FormatoExcel Then
                        res1 = Report.ExportToStream(ExportFormatType.Excel)
                    Else
                        res1 = Report.ExportToStream(ExportFormatType.PortableDocFormat)
                    End If

                    If Not res1 Is Nothing Then
                        _ListaPDF.Add(res1)
                    End If
                End Using
            Next

        Catch ex As Exception
            ' Keeping only the text here lets MostrarPDFGerado show the error; classes after the
            ' failing one are not generated.
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    Private Sub MostrarPDFGerado()

        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            _send = True
            Exit Sub
        End If

        If _ListaPDF.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _send = True
            Exit Sub
        End If

        If _FormatoExcel Then
            ' Excel output is packed into one zip, with .xls given as the extension for the files
            ' inside. It is delivered as generic content named .zip.
            _pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".xls")
            If _send Then SendFile(_pdf, "Horas_Leccionadas_Docentes_Anual.zip", InovarMais.Core.Shared.DownloadContentType.GenericContent) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Leccionadas_Docentes_Anual", ".zip", InovarMais.Core.Shared.DownloadContentType.GenericContent))
        Else
            ' PDF output always goes through the merge, even when there is only one stream.
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
            If _send Then SendFile(_pdf, "Horas_Leccionadas_Docentes_Anual.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Leccionadas_Docentes_Anual", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        End If
        _send = True

    End Sub

#Region "Propriedades"

    ''' <summary>
    ''' Holds the bytes of the last delivered result; it is read through the PDF property.
    ''' </summary>
    Dim _pdf As Byte()
    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#End Region

End Class
