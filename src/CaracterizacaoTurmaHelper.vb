' Builds an XLSX workbook of class characterization questionnaire answers for the students of one
' school and school year, and can record an RGPD access log for it. The constructor loads the
' year's questionnaires and the school's classes, which are regular classes plus vocational ones
' when the application config enables them, and keeps only classes that have a questionnaire
' assigned. Callers pick classes with GetTurmas and pass them to ToExcel with a questionnaire ID.
' CreateExcel writes the header first, which fills the ordered property list and the
' consulted-details map, then writes regular and vocational student rows, each pass recording the
' student, enrolment and guardian keys it read. The logging overload saves a log only when the
' workbook has bytes, and SaveRGPDLog also needs both consulted students and consulted details.
Imports i9
Imports InovarServices
Imports InovarMais.Core.Extensions.Collections
Imports ServiceStack.Text

''' <summary>
''' Per-export state (_questionario, _tipoEnsino, _alunosConsultados, _detalhesConsultados) lives in
''' fields that every ToExcel call overwrites, so the log written by one call reflects only that
''' call's workbook.
''' </summary>
Public Class CaracterizacaoTurmaHelper

#Region "Properties"

    ''' <summary>
    ''' Background colour applied to every header and data cell; align centres every cell except the
    ''' student name in data rows.
    ''' </summary>
    Private backColor = CShort(64)
    Private align = ExcelManager.HorizontalAlignment.Centered
    Private _idEscola As Integer
    Private _anoLetivo As Integer
    ''' <summary>
    ''' Each student-loading pass sets this before its AddAlunos call reads it, because CreateExcel
    ''' evaluates GetAlunos or GetAlunosProfissional as the argument before AddAlunos runs.
    ''' </summary>
    Private _tipoEnsino As Caracterizacao.Helpers.TipoDeEnsino
    ''' <summary>
    ''' Chosen by ToExcel from Questionarios; FirstOrDefault leaves it Nothing when no questionnaire
    ''' has the given ID.
    ''' </summary>
    Private _questionario As Caracterizacao.Config.Questionario
    ''' <summary>
    ''' Filled by GetTurmasEConfig and holds only classes whose IDQuestionarioCaracterizacao is
    ''' non-empty.
    ''' </summary>
    Private Turmas As List(Of InovarServices.DALDTOs.DTOTurmas)
    ''' <summary>
    ''' Keys of every student read during the current export; CreateExcel resets it and SaveRGPDLog
    ''' sends it.
    ''' </summary>
    Private _alunosConsultados As List(Of InovarServices.IdsAlunoMatricula)
    ''' <summary>
    ''' Maps each entity type to the detail labels the header exposes; GuardaDetalhesConsultados
    ''' rebuilds it on every header.
    ''' </summary>
    Private _detalhesConsultados As Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))

    Public Property Questionarios As List(Of Caracterizacao.Config.Questionario)

#End Region

#Region "ctor"

    ''' <summary>
    ''' The fields must be set before the two loads, since GetQuestionarios reads _anoLetivo and
    ''' GetTurmasEConfig reads _idEscola.
    ''' </summary>
    Public Sub New(ByVal anoLetivo As Integer, ByVal idEscola As Integer)
        _anoLetivo = anoLetivo
        _idEscola = idEscola


        GetQuestionarios()

        GetTurmasEConfig(_anoLetivo)
    End Sub

#End Region

#Region "Create Excel"
    ''' <summary>
    ''' Produces the same workbook as the logging overload but never writes an RGPD log.
    ''' </summary>
    <Obsolete("Usar metodo com log RGPD")>
    Public Function ToExcel(ByVal idQuestionario As String, ByVal turmas As List(Of InovarServices.DALDTOs.DTOTurmas)) As Byte()
        _questionario = _Questionarios.FirstOrDefault(Function(x) x.ID = idQuestionario)

        Return CreateExcel(turmas)
    End Function

    ''' <summary>
    ''' The log is written only when CreateExcel returned a non-empty byte array, so an empty result
    ''' leaves no log entry.
    ''' </summary>
    Public Function ToExcel(ByVal idQuestionario As String, ByVal turmas As List(Of InovarServices.DALDTOs.DTOTurmas), ip As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) As Byte()
        _questionario = _Questionarios.FirstOrDefault(Function(x) x.ID = idQuestionario)

        Dim excell = CreateExcel(turmas)
        If excell IsNot Nothing AndAlso excell.Length > 0 Then
            SaveRGPDLog(ip, vista, entUtilizador)
        End If

        Return excell
    End Function

    ''' <summary>
    ''' The header must come first because AddCabecalho fills propriedades, whose order defines the
    ''' answer columns of every data row.
    ''' </summary>
    Private Function CreateExcel(ByVal turmas As List(Of InovarServices.DALDTOs.DTOTurmas)) As Byte()

        Using exc As New ExcelManager.PrettyXLSX
            ' The workbook has exactly one sheet, named "sh", and every row goes to it.
            exc.CreatSingleShet("sh")

            Dim propriedades As New List(Of String)
            AddCabecalho(_questionario, exc, propriedades)

            ' A fresh list per export keeps students from an earlier ToExcel call out of this
            ' call's log.
            _alunosConsultados = New List(Of InovarServices.IdsAlunoMatricula)
            ' Regular students come first and vocational students follow; AddAlunos sorts each
            ' group on its own, so the two are not interleaved.
            AddAlunos(GetAlunos(turmas), propriedades, exc)
            AddAlunos(GetAlunosProfissional(turmas), propriedades, exc)

            Return exc.AsByteArray
        End Using
    End Function

    ''' <summary>
    ''' For each student, writes four identity cells and then one cell per entry of propriedades in
    ''' the same order, so each row lines up with the second header row; the dictionary key is the
    ''' process number.
    ''' </summary>
    Private Sub AddAlunos(ByVal alunos As Dictionary(Of Integer, DadosDoAlunoTurma), ByVal propriedades As List(Of String), ByRef xls As ExcelManager.PrettyXLSX)

        ' When there are no students, no rows are written and no CaraterizacaoTurma is built.
        If alunos.HasItems Then

            Const propAnoRet As String = "Ano de escolaridade das retenções"
            Dim lista = alunos.Keys.ToList
            ' One CaraterizacaoTurma serves the whole pass, built from five connection strings,
            ' every process number, the year, the current _tipoEnsino and the questionnaire ID.
            Dim _Caraterizacao As New Caracterizacao.ViewLogic.CaraterizacaoTurma(InovarMais.Core.SQL.GetConnectionString(InovarMais.Core.Shared.BdItem.Dinamica),
                                                                                   InovarMais.Core.SQL.GetConnectionString(InovarMais.Core.Shared.BdItem.DBPSP),
                                                                                   InovarMais.Core.SQL.GetConnectionString(InovarMais.Core.Shared.BdItem.InovarDL),
                                                                                   InovarMais.Core.SQL.GetConnectionString(InovarMais.Core.Shared.BdItem.InovarGestor),
                                                                                   InovarMais.Core.SQL.GetConnectionString(InovarMais.Core.Shared.BdItem.InovarSISO),
                                                                                   lista,
                                                                                   _anoLetivo,
                                                                                   _tipoEnsino,
                                                                                   _questionario.ID)



            '08-04-2020 Add order
            For Each kvpAluno In alunos.OrderBy(Function(x) x.Value.FK_Ano).ThenBy(Function(x) x.Value.Nome_Turma).ThenBy(Function(x) x.Value.Nome_Aluno)
                ' Rows are sorted by FK_Ano, then class name, then student name; the first four
                ' cells match the header's N.º, Nome, Ano and Turma columns.
                Dim cells As New List(Of ExcelManager.PrettyXLSX.Cell)
                cells.Add(New ExcelManager.PrettyXLSX.Cell(kvpAluno.Value.Num_Processo, BackgroundColor:=backColor, Align:=align))
                cells.Add(New ExcelManager.PrettyXLSX.Cell(kvpAluno.Value.Nome_Aluno, BackgroundColor:=backColor))
                cells.Add(New ExcelManager.PrettyXLSX.Cell(kvpAluno.Value.Ano_Turma, BackgroundColor:=backColor, Align:=align))
                cells.Add(New ExcelManager.PrettyXLSX.Cell(kvpAluno.Value.Nome_Turma, BackgroundColor:=backColor, Align:=align))

                ' Answers are looked up by the student's process number, the same key used in the
                ' alunos dictionary.
                Dim CaracterizacaoAluno = _Caraterizacao.GetCaraterizacaoAluno(kvpAluno.Key)
                For Each strProp As String In propriedades

                    Dim selProp = strProp
                    ' "--" is passed as the fallback when the student's answers do not yield this
                    ' property.
                    Dim str = CaracterizacaoAluno.Try(selProp, "--")
                    Dim lstTemp As New List(Of String)
                    ' Values that are JSON arrays are parsed into a list of strings; other values
                    ' stay as they are.
                    If Caracterizacao.Helpers.Utils.EJson(str) Then
                        lstTemp = str.FromJson(Of List(Of String))()
                    End If

                    ' A non-empty list becomes one text: retention years go through
                    ' GetStringAnosAgrupado, every other property is joined with ToCsv.
                    If lstTemp.Count > 0 Then
                        If selProp = propAnoRet Then
                            str = Caracterizacao.Helpers.Utils.GetStringAnosAgrupado(lstTemp)
                        Else
                            str = lstTemp.ToCsv
                        End If
                    End If

                    ' An empty JSON array leaves lstTemp empty and str unchanged. Example: "[]"
                    ' passes EJson, yields no items, becomes "" here, and is written as "--"
                    ' below.
                    If str = "[]" Then
                        str = ""
                    End If

                    ' Any empty answer is shown as "--" so no data cell is left blank.
                    cells.Add(New ExcelManager.PrettyXLSX.Cell(If(str = "", "--", str), BackgroundColor:=backColor, Align:=align))
                Next

                xls.AddRow(cells.ToArray())
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes two header rows. The first has "Alunos" spanning four columns and then one cell per
    ''' category spanning its active question count. The second has one label per column. Example:
    ''' categories of 3 and 2 questions give 4+3+2 = 9 columns in each row.
    ''' </summary>
    Private Sub AddCabecalho(ByVal q As Caracterizacao.Config.Questionario, ByRef xls As ExcelManager.PrettyXLSX, ByRef propriedades As List(Of String))
        Dim perguntasAtivas = q.Perguntas.Where(Function(x) x.Ativo)
        ' Questions are ordered by OrdemDaCategoria before grouping, and GroupBy keeps keys in
        ' order of first appearance, so categories follow that order.
        Dim dicPerg = perguntasAtivas.OrderBy(Function(x) x.OrdemDaCategoria).GroupBy(Function(x) x.Categoria, Function(x) x).ToDictionary(Function(k) k.Key, Function(v) v.ToList)

        Dim cells As New List(Of ExcelManager.PrettyXLSX.Cell)
        Dim cells2 As New List(Of ExcelManager.PrettyXLSX.Cell)

        cells.Add(New ExcelManager.PrettyXLSX.Cell("Alunos", ColumnSpan:=4, BackgroundColor:=backColor, Align:=align))
        cells2.Add(New ExcelManager.PrettyXLSX.Cell("N.º", BackgroundColor:=backColor, Align:=align))
        cells2.Add(New ExcelManager.PrettyXLSX.Cell("Nome", BackgroundColor:=backColor, Align:=align))
        cells2.Add(New ExcelManager.PrettyXLSX.Cell("Ano", BackgroundColor:=backColor, Align:=align))
        cells2.Add(New ExcelManager.PrettyXLSX.Cell("Turma", BackgroundColor:=backColor, Align:=align))

        For Each kvpCategoria In dicPerg
            cells.Add(New ExcelManager.PrettyXLSX.Cell(kvpCategoria.Key, ColumnSpan:=kvpCategoria.Value.Count, BackgroundColor:=backColor, Align:=align))
            For Each p As Caracterizacao.Config.Pergunta In kvpCategoria.Value.OrderBy(Function(x) x.Ordem)
                Dim str = p.Legenda
                ' When two questions in the same category share a legend, both columns use the
                ' property name instead, so the labels differ.
                If kvpCategoria.Value.Where(Function(x) x.Legenda = str).Count > 1 Then
                    str = p.Propriadade
                End If

                cells2.Add(New ExcelManager.PrettyXLSX.Cell(str, BackgroundColor:=backColor, Align:=align))
                ' Property names are added in exactly the order their labels are written, which
                ' AddAlunos relies on.
                propriedades.Add(p.Propriadade)
            Next
        Next

        xls.AddRow(cells.ToArray)
        xls.AddRow(cells2.ToArray)

        ' Uses the same active questions as the header, so the logged details match the visible
        ' columns.
        GuardaDetalhesConsultados(perguntasAtivas)
    End Sub
#End Region

#Region "Alunos"

    ''' <summary>
    ''' Reads only EnsinoPrescolarBasico classes and keeps enrolments whose situation is in the
    ''' service's matriculated set. ToDictionary raises an exception if one class lists a process
    ''' number twice. Across classes, a later class overwrites an earlier entry for the same process
    ''' number.
    ''' </summary>
    Private Function GetAlunos(ByVal turmas As List(Of InovarServices.DALDTOs.DTOTurmas)) As Dictionary(Of Integer, DadosDoAlunoTurma)
        Dim Dic As New Dictionary(Of Integer, DadosDoAlunoTurma)

        Dim _AlunoService As New InovarServices.EnsinoBasico.AlunoService()
        Dim _matriculaService = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService
        Dim situacoesMatriculado = New InovarServices.GLOBAL_.UtilService().GetSituacoesMatriculado()
        ' AddAlunos passes _tipoEnsino to CaraterizacaoTurma; the regular pass reads PorDefinir.
        _tipoEnsino = Caracterizacao.Helpers.TipoDeEnsino.PorDefinir

        For Each t In turmas.Where(Function(x) x.ModalidadeEnsino_ = InovarServices.ModalidadeDeEnsino.EnsinoPrescolarBasico).ToList
            Dim alunosMatriculados = _matriculaService.DaListaAlunosTurmaComEncEducacao(t.PK_Turma) _
                              .Where(Function(x) situacoesMatriculado.Contains(x.FK_SituacaoMatricula))
            Dim listaAlunos = alunosMatriculados _
                              .Select(Function(al)
                                          Return New DadosDoAlunoTurma() With {.Ano_Turma = t.AnoEscolar, .Nome_Turma = t.NomeTurma, .Num_Processo = al.NumeroProcesso, .Nome_Aluno = al.NomeAluno, .FK_Ano = t.FK_Ano}
                                      End Function)

            Dim dicAlunos = listaAlunos.ToDictionary(Function(x) x.Num_Processo).ToList

            dicAlunos.ForEach(Sub(x) Dic(x.Key) = x.Value)

            ' Records the keys of every matriculated student in this class for the RGPD log.
            GuardaAlunosConsultados(alunosMatriculados)


        Next

        Return Dic
    End Function

    ''' <summary>
    ''' Reads Profissional classes from the vocational service and uses every student it returns,
    ''' without the matriculated-situation filter used for regular classes. Duplicate process
    ''' numbers behave as in GetAlunos.
    ''' </summary>
    Private Function GetAlunosProfissional(ByVal turmas As List(Of InovarServices.DALDTOs.DTOTurmas)) As Dictionary(Of Integer, DadosDoAlunoTurma)
        Dim Dic As New Dictionary(Of Integer, DadosDoAlunoTurma)

        Dim turmasProfissional = turmas.Where(Function(x) x.ModalidadeEnsino_ = InovarServices.ModalidadeDeEnsino.Profissional).ToList
        If turmasProfissional Is Nothing Then
            Return Dic
        End If
        ' Set even when no vocational class exists; AddAlunos then receives an empty dictionary
        ' and does nothing.
        _tipoEnsino = Caracterizacao.Helpers.TipoDeEnsino.Profissional
        Dim _TurmaWebService = New InovarProfissionalDAL.DAL.TurmaWebService

        For Each t In turmasProfissional
            Dim listaAlunos = _TurmaWebService.GetListaAlunosTurma_InovarAlunos(t.PK_Turma)
            Dim listaAlunosProcessada = listaAlunos.Select(Function(al)
                                                               Return New DadosDoAlunoTurma() With {.Ano_Turma = t.AnoEscolar, .Nome_Turma = t.NomeTurma, .Num_Processo = al._Processo, .Nome_Aluno = al._NomeAluno, .FK_Ano = t.FK_Ano}
                                                           End Function)

            Dim dicAlunos = listaAlunosProcessada.ToDictionary(Function(x) x.Num_Processo).ToList

            dicAlunos.ForEach(Sub(x) Dic(x.Key) = x.Value)

            GuardaAlunosProfissionalConsultados(listaAlunos)
        Next

        Return Dic
    End Function

#End Region

#Region "Consultas"

    ''' <summary>
    ''' Loads the school's regular classes for the given year, adds vocational classes when the
    ''' application config has them, asks each class's extra-data service for its characterization
    ''' config to get a questionnaire ID, and drops classes without one. Turmas is replaced on each
    ''' call.
    ''' </summary>
    Public Sub GetTurmasEConfig(ByVal anoLetivo As Integer)
        Dim listaTurmas = (New InovarServices.EnsinoBasico.TurmaService).DaListaTurmas(_idEscola, anoLetivo)

        Dim configProfissional As InovarProfissionalDAL.DAL.Configuracao
        If ApplicationHelper.GetFromApplication.Config.TemProfissional Then
            configProfissional = InovarServices.GLOBAL_.Profissional.ProfisionalService.GetConfig(_idEscola)
            ' configProfissional is set only inside this branch, and its AnoCurricular123 value is
            ' passed to the vocational class query.
            listaTurmas.AddRange(InovarServices.GLOBAL_.Profissional.ProfisionalService.DevolveTurmasProfissional(_idEscola, anoLetivo, True, configProfissional.AnoCurricular123))
        End If


        For Each itm As InovarServices.DALDTOs.DTOTurmas In listaTurmas
            Dim extraDataService = InovarServices.DadosExtraTurmaFactory.GetService(itm.AppItem_)
            ' The extra-data service is chosen from the class's AppItem_, so regular and
            ' vocational classes can read their config from different sources.
            Dim temp = extraDataService.Get(Of InovarDal.DataStructRegular.ConfigTurmaCaracterizacao)(itm.PK_Turma)
            Dim idQuestionario = temp.GetQuestionario
            itm.IDQuestionarioCaracterizacao = idQuestionario
        Next

        ' A class with a null or empty questionnaire ID cannot be matched by GetTurmas, so it is
        ' removed here.
        listaTurmas.RemoveAll(Function(x) String.IsNullOrEmpty(x.IDQuestionarioCaracterizacao))

        Turmas = listaTurmas
    End Sub

    Private Sub GetQuestionarios()
        Questionarios = (New Caracterizacao.Config.ConfigService(_anoLetivo)).GetConfig
    End Sub

    ''' <summary>
    ''' Exact match on questionnaire ID; returns an empty list when no classes have been loaded.
    ''' </summary>
    Public Function GetTurmas(idQuestionario As String) As List(Of InovarServices.DALDTOs.DTOTurmas)
        If Turmas Is Nothing Then Return New List(Of InovarServices.DALDTOs.DTOTurmas)
        Return Turmas.FindAll(Function(x) x.IDQuestionarioCaracterizacao = idQuestionario)
    End Function

    ''' <summary>
    ''' The anonymous type uses Key fields, so Distinct compares the student, enrolment and guardian
    ''' triple by value and drops repeats within one class.
    ''' </summary>
    Private Sub GuardaAlunosConsultados(alunos As IEnumerable(Of InovarServices.DALDTOs.DTOAlunosTurma))
        If _alunosConsultados Is Nothing Then _alunosConsultados = New List(Of InovarServices.IdsAlunoMatricula)

        If alunos.HasItems Then
            _alunosConsultados.AddRange(alunos.Select(Function(al) New With {Key .FK_Aluno = al.FK_Aluno, Key .FK_Matricula = al.FK_Matricula, Key .PK_EncEdc = al.PK_EncEdc}).Distinct.Select(Function(a) New InovarServices.IdsAlunoMatricula(a.FK_Aluno, a.FK_Matricula, a.PK_EncEdc, False, InovarMais.Core.Shared.AppItem.LandaRia)))
        End If
    End Sub

    ''' <summary>
    ''' Guardian keys come from a single service call over the distinct enrolment IDs. Dictionary
    ''' Try supplies each student's key by enrolment, and Distinct again removes repeated triples.
    ''' </summary>
    Private Sub GuardaAlunosProfissionalConsultados(alunos As IEnumerable(Of InovarProfissionalDAL.DALDTOs.DTOAlunoTurma_InovarAlunos))
        If _alunosConsultados Is Nothing Then _alunosConsultados = New List(Of InovarServices.IdsAlunoMatricula)

        If alunos.HasItems Then
            Dim serviceProfissional As New InovarServices.GLOBAL_.Profissional.ProfissionalMatriculaService
            Dim dicIdMatriculaEncarregado = serviceProfissional.DaPksEncarregadosEducacaoPorMatricula(alunos.Distinct(Function(x) x._IDMatricula))
            ' Guardian keys are looked up per matriculation. Vocational entries are tagged
            ' GalmelioSisoPlus, regular ones LandaRia.
            _alunosConsultados.AddRange(alunos.Select(Function(al) New With {Key al, Key .PK_EncEdc = dicIdMatriculaEncarregado.Try(al._IDMatricula)}).Select(Function(a) New With {Key .FK_Aluno = a.al._FKAluno, Key .FK_Matricula = a.al._IDMatricula, Key .PK_EncEdc = a.PK_EncEdc}).Distinct.Select(Function(a) New InovarServices.IdsAlunoMatricula(a.FK_Aluno, a.FK_Matricula, a.PK_EncEdc, False, InovarMais.Core.Shared.AppItem.InovarSisoPlus)))

        End If
    End Sub

    ''' <summary>
    ''' Maps each active, non-user-created question to an RGPD entity type by category and to a
    ''' detail label by legend. Example: category "Dados dos Alunos", legend "ASE", property
    ''' "Escalão ASE" becomes Outra_Entidade_Encarregado_de_Educacao with "Escalão ASE". "Outros"
    ''' with another property produces an empty label and is not stored.
    ''' </summary>
    Private Sub GuardaDetalhesConsultados(listaPerguntas As IEnumerable(Of Caracterizacao.Config.Pergunta))
        ' The map is rebuilt from scratch, so only the current questionnaire's details are logged.
        _detalhesConsultados = New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
        If listaPerguntas.HasItems Then

            For Each p In listaPerguntas.Where(Function(x) x.Ativo AndAlso Not x.CreatedByUser).ToList
                Dim TipoEntidade As InovarServices.RGPD_Helper.TipoEntidadeRGPD
                Select Case p.Categoria
                    Case "Dados dos Alunos"
                        TipoEntidade = InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno
                    Case "Dados do Pai"
                        TipoEntidade = InovarServices.RGPD_Helper.TipoEntidadeRGPD.Outra_Entidade_Pai
                    Case "Dados da Mãe"
                        TipoEntidade = InovarServices.RGPD_Helper.TipoEntidadeRGPD.Outra_Entidade_Mae
                    Case "Dados do Encarregado de Educação"
                        TipoEntidade = InovarServices.RGPD_Helper.TipoEntidadeRGPD.Encarregado_de_Educacao
                    Case Else
                        Continue For
                End Select

                Dim detalhesConsultado As String = ""
                Select Case p.Legenda
                    Case "Género"
                        detalhesConsultado = "Sexo"

                    Case "Outros"
                        If p.Propriadade = "NEE" AndAlso TipoEntidade = InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno Then
                            TipoEntidade = InovarServices.RGPD_Helper.TipoEntidadeRGPD.Outra_Entidade_Encarregado_de_Educacao
                            detalhesConsultado = p.Propriadade
                        End If

                    Case "Nº telefone", "Email"
                        detalhesConsultado = "Contactos"

                    Case "ASE"
                        If p.Propriadade = "Escalão ASE" AndAlso TipoEntidade = InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno Then
                            TipoEntidade = InovarServices.RGPD_Helper.TipoEntidadeRGPD.Outra_Entidade_Encarregado_de_Educacao
                            detalhesConsultado = p.Propriadade
                        End If

                    Case Else
                        Continue For
                End Select

                ' Entity types get a list only when at least one label applies; AddWhenNotExists
                ' keeps each label once per type.
                If Not String.IsNullOrWhiteSpace(detalhesConsultado) Then
                    If Not _detalhesConsultados.ContainsKey(TipoEntidade) Then
                        _detalhesConsultados(TipoEntidade) = {detalhesConsultado}.ToList
                    Else
                        _detalhesConsultados(TipoEntidade).AddWhenNotExists(detalhesConsultado)
                    End If
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Logs nothing unless both students and details were recorded; each ContainsKey flag tells the
    ''' log which entity types the export exposed.
    ''' </summary>
    Private Sub SaveRGPDLog(ip As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        If _alunosConsultados.HasItems AndAlso _detalhesConsultados.HasItems Then

            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(_alunosConsultados _
                                                                   , _detalhesConsultados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno) _
                                                                   , _detalhesConsultados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Outra_Entidade_Encarregado_de_Educacao) _
                                                                   , _detalhesConsultados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Outra_Entidade_Pai) _
                                                                   , _detalhesConsultados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Outra_Entidade_Mae) _
                                                                   , _detalhesConsultados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Encarregado_de_Educacao) _
                                                                   , _detalhesConsultados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Encarregado_de_Educacao) _
                                                                   , ip _
                                                                   , "LandaRia" _
                                                                   , vista _
                                                                   , entUtilizador _
                                                                   , _detalhesConsultados _
                                                                   )
        End If

    End Sub

#End Region

#Region "DadosDoAlunoTurma"

    ''' <summary>
    ''' Row data for one student. FK_Ano is used only to sort rows, while Ano_Turma is the year text
    ''' shown in the workbook.
    ''' </summary>
    Public Class DadosDoAlunoTurma
        Public Property Num_Processo As Integer
        Public Property Nome_Aluno As String
        Public Property Nome_Turma As String
        Public Property Ano_Turma As String
        Public Property FK_Ano As Integer
    End Class

#End Region

End Class
