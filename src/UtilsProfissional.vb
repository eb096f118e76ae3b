' Shared helpers for the professional-education module: tolerant date parsing, filling the
' academic-year combo, size and numeric checks on input, Portuguese long dates, report header
' data, student ordering and synthesis lock checks. Most methods read the school or academic year
' from ApplicationHelper.GetFromApplication() or SessionHelper.GetFromSession(), so they need a
' live application and session context. Several methods only remap or default their arguments and
' then delegate to services. Option Compare Text makes = and <> string comparisons in this file
' case-insensitive.
Option Compare Text

Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarServices

Public Class UtilsProfissional
    Private Shared ServicoCurso As New CursoService
    Private Shared ServicoMatricula As New MatriculaService
    Private Shared ServicoUtil As New UtilService
    Private Shared ServicoHabilitacoes As New HabilitacaoService
    Private Shared ServicoAluno As New AlunoService
    Private Shared ServicoTurma As New TurmaService
    Private Shared ServicoFaltas As New FaltasService
    Private Shared ServicoImpressoes As New ImpressoesService

    ''' <summary>
    ''' Tries CDate first; when that throws, splits Data on '-' or '/' and builds the date by hand.
    ''' A year part longer than four characters, such as one followed by a time, keeps only its
    ''' first four characters. A string with neither separator matches no Case, and the function
    ''' returns its default, Date.MinValue.
    ''' </summary>
    Public Shared Function CDateMinha(ByVal Data As String) As DateTime
        Try
            ' The literal is a culture probe: under a culture that does not read day-month-year it
            ' throws, so every input goes to the manual parsing in the Catch.
            Dim UmaData As Date = CDate("31-08-2009")
            CDateMinha = CDate(Data)
        Catch ex As Exception
            Dim strData() As String = Nothing

            Dim Ano As Integer = 0
            Dim Mes As Integer = 0
            Dim Dia As Integer = 0

            ' With '-', a first part above 100 means year first. Otherwise the order is day,
            ' month, year, e.g. 'd-m-yyyy hh:mm' splits into day, month and 'yyyy hh:mm', and the
            ' year keeps 'yyyy'.
            Select Case True
                Case InStr(Data, "-") <> 0
                    strData = Split(Data, "-")

                    If CInt(strData(0)) > 100 Then 'formato ano/mes/dia yyyy/mm/dd ou seja o ano começa
                        Dia = strData(2)
                        Mes = strData(1)
                        If Len(strData(0)) > 4 Then
                            Ano = CInt(Mid(strData(0), 1, 4))
                        Else
                            Ano = CInt(strData(0))
                        End If
                    Else 'formato dia/mes/ano dd/mm/yyyy
                        Dia = strData(0)
                        Mes = strData(1)
                        If Len(strData(2)) > 4 Then
                            Ano = CInt(Mid(strData(2), 1, 4))
                        Else
                            Ano = CInt(strData(2))
                        End If
                    End If

                    CDateMinha = New Date(Ano, Mes, Dia)
                ' With '/', the order is month, day, year: the first part becomes the month
                ' argument of New Date and the second the day.
                Case InStr(Data, "/") <> 0
                    strData = Split(Data, "/")

                    If Len(strData(2)) > 4 Then
                        Ano = CInt(Mid(strData(2), 1, 4))
                    Else
                        Ano = CInt(strData(2))
                    End If

                    CDateMinha = New Date(Ano, CInt(strData(0)), CInt(strData(1)))
            End Select
        End Try
    End Function

    Public Shared Function _ListaNIFsEscolasContextoEmpresarial() As IEnumerable(Of String)
        Return GLOBAL_.Profissional.ProfisionalService.ListaNIFsEscolasContextoEmpresarial()
    End Function

    ''' <summary>
    ''' Fills cmb with the school's academic years, showing AnoTexto and using the integer Ano as
    ''' the value. ultimoAno ends as the Ano of the last row read, so the optional extra year
    ''' follows whichever year the service returns last.
    ''' </summary>
    Public Shared Sub PreencheComboAnoLectivo(ByVal cmb As Gizmox.WebGUI.Forms.ComboBox, Optional ByVal AcrescentaNovoAno As Boolean = False)
        Dim _AnoLectivoService As New InovarProfissionalDAL.DAL.AnoLectivoService
        Dim _dsAnosLectivos As New DataSet
        _dsAnosLectivos = _AnoLectivoService.DaListaAnosLectivos(ApplicationHelper.GetFromApplication().Escola.ID)
        Dim _Data As New DataTable
        _Data.Columns.Add("Ano", GetType(Integer))
        _Data.Columns.Add("AnoTexto", GetType(String))
        _Data.AcceptChanges()
        Dim ultimoAno As Integer = 0
        For Each _Row As DataRow In _dsAnosLectivos.Tables(0).Rows
            _Data.Rows.Add(_Row(InovarProfissionalDAL.DAL.AnoLectivo.Columns.Ano), _Row(InovarProfissionalDAL.DAL.AnoLectivo.Columns.AnoLectivoX))
            _Data.AcceptChanges()
            ultimoAno = _Row(InovarProfissionalDAL.DAL.AnoLectivo.Columns.Ano)
        Next
        ' The extra row is N = ultimoAno + 1, with text 'N/' plus the last two digits of N + 1.
        ' With no years listed, ultimoAno stays 0 and the row becomes 1 with text '1/'.
        If AcrescentaNovoAno Then
            _Data.Rows.Add(ultimoAno + 1, CStr(ultimoAno + 1) + "/" + Mid(CStr(ultimoAno + 2), 3, 2))
            _Data.AcceptChanges()
        End If
        '----------------------------------------------------------
        Gui.FillCombo(cmb, _Data, "AnoTexto", "Ano")
    End Sub

    ''' <summary>
    ''' Converts the limit to bytes at 1048576 bytes per MB and returns True only when the file is
    ''' strictly larger, so a file exactly at the limit passes.
    ''' </summary>
    Public Shared Function CheckFicheiroUltrapassaTamanhoMaximo(TamanhoMaximoMB As Integer, TamanhoFicheiroBytes As Long) As Boolean
        Return If((TamanhoMaximoMB * 1048576) < TamanhoFicheiroBytes, True, False)
    End Function

    Public Shared Function FazTexto(ByVal Txt As String) As String
        Return Txt.ToCrystal
    End Function

    ''' <summary>
    ''' Minutes per teaching period for the session's academic year. A per-year value in the
    ''' configuration wins; otherwise the result is 50 from 2012 onward and 45 before.
    ''' </summary>
    Public Shared Function GetValorFormulaParaMinutosTempoLectivo() As Double
        Dim sessHelper = SessionHelper.GetFromSession()
        Dim appHelper = ApplicationHelper.GetFromApplication()

        If appHelper.Config_profissional.ValorFormulaParaMinutosTempoLetivo.ContainsKey(sessHelper.AnoLectivoProfissional.AnoLectivoInteiro) Then
            Return appHelper.Config_profissional.ValorFormulaParaMinutosTempoLetivo.Item(sessHelper.AnoLectivoProfissional.AnoLectivoInteiro)
        ElseIf sessHelper.AnoLectivoProfissional.AnoLectivoInteiro >= 2012 Then
            Return 50
        Else
            Return 45
        End If
    End Function

    ''' <summary>
    ''' Each read builds a new Escola from the application's school ID, so every access constructs a
    ''' fresh object.
    ''' </summary>
    Public Shared ReadOnly Property DadosEscolaProfissinal() As Escola
        Get
            Return New Escola(ApplicationHelper.GetFromApplication.Escola.ID)
        End Get
    End Property

    Public Shared Function CarregaVariaveisGlobaisProfissional() As AnoLectivo
        Dim AnoLectivoServ As New AnoLectivoService
        Return New AnoLectivo(AnoLectivoServ.DaPKAnoLectivoActivo(ApplicationHelper.GetFromApplication.Escola.ID))
    End Function
    ''' <summary>
    ''' Sizes the array from stream.Length, so the stream must report its length; Convert.ToInt32
    ''' throws above Integer.MaxValue. It loops because Read may return fewer bytes than asked. A
    ''' Read of 0 ends early and leaves the remaining bytes zero. The stream is closed before
    ''' returning.
    ''' </summary>
    Public Shared Function StreamToByteArray(ByRef stream As System.IO.Stream) As Byte()
        Dim bytesAvailable As Integer = Convert.ToInt32(stream.Length)
        Dim bytes(bytesAvailable - 1) As Byte
        Dim bytesLidos As Integer = 0
        Do While bytesLidos < bytesAvailable
            Dim n As Integer = stream.Read(bytes, bytesLidos, bytesAvailable - bytesLidos)
            If n = 0 Then Exit Do
            bytesLidos += n
        Loop
        stream.Close()
        Return bytes
    End Function

    ''' <summary>
    ''' True when the text parses as a Double under the current culture, so the decimal separator
    ''' follows that culture.
    ''' </summary>
    Public Shared Function VerificaCamposDecimaisDataGrid(ByVal Valor As String) As Boolean
        Dim _out As Double
        Dim _s As String = Valor

        If Not Double.TryParse(_s, _out) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' True only when the text parses as an Integer, so '1.5' or a value beyond Integer range
    ''' returns False.
    ''' </summary>
    Public Shared Function VerificaCamposInteirosDataGrid(ByVal Valor As String) As Boolean
        Dim _out As Double
        Dim _s As String = Valor

        If Not Integer.TryParse(_s, _out) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' IDAno values 101, 102 and 103 map to 14, 15 and 16 before the shared lookup; every other
    ''' value passes unchanged.
    ''' </summary>
    Public Shared Function GetDescricaoAnoCurricular(ByVal IDAno As Integer, _
                                                     ByVal AnoCurricular123 As Boolean) As String
        Select Case IDAno
            Case 101 : IDAno = 14
            Case 102 : IDAno = 15
            Case 103 : IDAno = 16
        End Select
        Return UtilService.GetDescricaoAnoCurricular(IDAno, AnoCurricular123)
    End Function

    ''' <summary>
    ''' Builds the characterisation report header from the professional school and the session's
    ''' academic year. When the right-hand school logo is DBNull, a white bitmap takes its place, so
    ''' the header always has an image.
    ''' </summary>
    Public Shared Function GetInfoCaracterizacao_profissional() As GUICaracterizacao.AppHelper
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim sessHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim imagemLogoEscolaBytes As Byte() = If(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable().GetFirstRow()("EscolaDireita") Is DBNull.Value,
                                                   Utils.GetWhiteBMPInByteArray(),
                                                   appHelper.Escola_Profissional.LogotiposRelatoriosDataTable().GetFirstRow()("EscolaDireita"))

        Return New GUICaracterizacao.AppHelper With {.ImagemEcola = imagemLogoEscolaBytes,
                                                     .ImagemRodape = appHelper.Escola_Profissional.LogotiposRelatoriosProfissional.Logotipo_FSE,
                                                     .NomeEsolaImpressao = appHelper.Escola_Profissional.NomeImpressao,
                                                     .Morada = appHelper.Escola_Profissional.Morada,
                                                     .Telefone = appHelper.Escola_Profissional.Telefone,
                                                     .Fax = appHelper.Escola_Profissional.Fax,
                                                     .Email = appHelper.Escola_Profissional.Email,
                                                     .AnoLetivo = sessHelper.AnoLectivoProfissional.AnoLectivoInteiro,
                                                     .AnoLetivoTexto = sessHelper.AnoLectivoProfissional.AnoLectivoTexto,
                                                     .TipoDeEnsino = Caracterizacao.Helpers.TipoDeEnsino.ENSINO_PROFISSIONAL}
    End Function

    ''' <summary>
    ''' Writes the date in Portuguese words, with a lowercase weekday, a capitalised month and no
    ''' zero padding. For example, a Friday on day 3 of month 5 gives 'sexta-feira, 3 de Maio de '
    ''' followed by the year, or '3 de Maio de ' and the year without the weekday.
    ''' </summary>
    Public Shared Function ConstroiDataExtenso(Data As Date, ColocaDiaSemana As Boolean) As String
        Dim Ret As String
        Dim DiaNome As String = ""
        Dim DiaNum As Integer = 0
        Dim MesNome As String = ""
        Dim MesNum As Integer = 0
        Dim AnoNum As Integer = 0

        Select Case Data.DayOfWeek
            Case DayOfWeek.Sunday : DiaNome = "domingo"
            Case DayOfWeek.Monday : DiaNome = "segunda-feira"
            Case DayOfWeek.Tuesday : DiaNome = "terça-feira"
            Case DayOfWeek.Wednesday : DiaNome = "quarta-feira"
            Case DayOfWeek.Thursday : DiaNome = "quinta-feira"
            Case DayOfWeek.Friday : DiaNome = "sexta-feira"
            Case DayOfWeek.Saturday : DiaNome = "sábado"
        End Select

        DiaNum = Data.Day

        Select Case Data.Month
            Case 1 : MesNome = "Janeiro"
            Case 2 : MesNome = "Fevereiro"
            Case 3 : MesNome = "Março"
            Case 4 : MesNome = "Abril"
            Case 5 : MesNome = "Maio"
            Case 6 : MesNome = "Junho"
            Case 7 : MesNome = "Julho"
            Case 8 : MesNome = "Agosto"
            Case 9 : MesNome = "Setembro"
            Case 10 : MesNome = "Outubro"
            Case 11 : MesNome = "Novembro"
            Case 12 : MesNome = "Dezembro"
        End Select

        AnoNum = Data.Year

        If ColocaDiaSemana Then
            Ret = DiaNome + ", " + CStr(DiaNum) + " de " + MesNome + " de " + CStr(AnoNum)
        Else
            Ret = CStr(DiaNum) + " de " + MesNome + " de " + CStr(AnoNum)
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Shows the error text in a modal dialog, so the call blocks until the dialog closes.
    ''' </summary>
    Public Shared Sub OpenPopupErrosProgressBar(ErroBarraProgresso As String)
        Dim erros As New JErrosProgressBar() With {.Erro = ErroBarraProgresso}
        erros.PopulateForm()
        erros.ShowDialog()
    End Sub

    ''' <summary>
    ''' Maps each enrolled student's Processo to the student's name. A Processo seen again keeps the
    ''' first name read.
    ''' </summary>
    Public Shared Function DaListaDeAlunosCaracterizacaoProfiissional(idTurma As Integer) As Dictionary(Of Integer, String)

        Dim alunosTurma As New Dictionary(Of Integer, String)
        Dim ListalunosTurma = GLOBAL_.Profissional.ProfissionalTurmaService.GetAlunosTurmaMatriculados(idTurma)

        For Each item As InovarServices.DALDTOs.DTOAlunosDaDisciplinaDoProfessor In ListalunosTurma
            If Not alunosTurma.ContainsKey(item.Processo) Then
                alunosTurma(item.Processo) = item.NomeAluno
            End If
        Next

        Return alunosTurma
    End Function

    ''' <summary>
    ''' Returns False without querying when the configuration does not let course directors change
    ''' summaries. Otherwise it returns True only if the professor directs at least one class in
    ''' that academic year.
    ''' </summary>
    Public Shared Function VerificaProfessorDCPodeAlterarSumarios(anoLectivo As Integer, idProfessor As Integer) As Boolean

        Dim trueOrFalse As Boolean = False

        If ApplicationHelper.GetFromApplication().Config_profissional.ConfigSumariosDCPodeMexer Then
            Dim objTurmas = New TurmaWebService()
            Dim ListaTurmas = objTurmas.DaListaTurmasDirectorCursoNoAnoLectivo(anoLectivo, idProfessor)
            trueOrFalse = ListaTurmas.Any()
        End If

        Return trueOrFalse
    End Function

    ''' <summary>
    ''' Replaces the caller's sequence with a new sorted List. It sorts by name when alphabetical
    ''' order is configured, else by Processo when that option is on, else by class number. OrderBy
    ''' is stable, so equal keys keep their earlier order.
    ''' </summary>
    Public Shared Sub SetStudentsSorted(Of T)(ByRef students As IEnumerable(Of T), name As Func(Of T, String), number As Func(Of T, Integer), process As Func(Of T, Integer))

        Dim appHelper = ApplicationHelper.GetFromApplication()

        If appHelper.Config_profissional.OrdenarPautaAlfabeticamente Then
            students = students.OrderBy(name).ToList()
            Return

        ElseIf appHelper.Config_profissional.NumPautaTurmaProcesso Then
            students = students.OrderBy(process).ToList()
            Return
        End If

        students = students.OrderBy(number).ToList()
    End Sub

    ''' <summary>
    ''' Applies the same ordering rules for callers holding a List variable. The ByRef argument is
    ''' replaced with a new list, not sorted in place.
    ''' </summary>
    Public Shared Sub SetStudentsSorted(Of T)(ByRef students As List(Of T), name As Func(Of T, String), number As Func(Of T, Integer), process As Func(Of T, Integer))

        Dim appHelper = ApplicationHelper.GetFromApplication()

        If appHelper.Config_profissional.OrdenarPautaAlfabeticamente Then
            students = students.OrderBy(name).ToList()
            Return

        ElseIf appHelper.Config_profissional.NumPautaTurmaProcesso Then
            students = students.OrderBy(process).ToList()
            Return
        End If

        students = students.OrderBy(number).ToList()
    End Sub
    ''' <summary>
    ''' When config is Nothing, it is loaded for idTurma. The period picks the flag pair and
    ''' intercalar picks the interim flag, e.g. period 2 with intercalar True reads
    ''' BloquearSinteses2PIntercalar. A period outside 1 to 3 returns False.
    ''' </summary>
    Public Shared Function CheckIfBlockSinteses(config As InovarDal.DataStructRegular.ConfigTurmaAvaliacao, idTurma As Integer, periodo As Integer, intercalar As Boolean) As Boolean

        Dim lock As Boolean = False

        If config Is Nothing Then
            config = CType(New InovarServices.DadosExtraTurmaProfissionalService(), InovarServices.IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(idTurma)
        End If
        Select Case periodo
            Case 1
                lock = If(intercalar,
                            config.BloquearSinteses1PIntercalar,
                            config.BloquearSinteses1P)
            Case 2
                lock = If(intercalar,
                            config.BloquearSinteses2PIntercalar,
                            config.BloquearSinteses2P)
            Case 3
                lock = If(intercalar,
                            config.BloquearSinteses3PIntercalar,
                            config.BloquearSinteses3P)
        End Select

        Return lock
    End Function
End Class
