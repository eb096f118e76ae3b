' Builds the data rows for the EB208 assessment-criteria report for professional courses.
' GetDataSourceProfissionalV2 gets the three class ids of the course. It keeps the subjects and
' modules that have hours in the year matching the given class, and can narrow them to one chosen
' subject and module. It then emits one Dados row per module, holding that module's criteria
' grouped by domain. Criteria, domain names and subdomains are loaded once up front and then
' filtered in memory per module. MyData groups report parameters such as class ids, subject,
' module and school year.
Imports System.Web
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports InovarDal.Enums
Imports InovarDal.Enums.App
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Reporting
Imports InovarMais.Reporting.Views
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.Util.Extension
Imports InovarServices.CriteriosDeAvaliacao
Imports InovarServices.CriteriosV2
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos.Enums
Imports Telerik.Reporting
Imports InovarMais.Core
Imports InovarServices.ConfiguracoesServices
Imports InovarServices.GLOBAL_

Partial Public Class EB208 : Inherits ButtonTelerik : Implements IAmReportButton

#Region "Dados Profissional V2"

    ''' <summary>
    ''' Returns one row per kept module, ordered by subject and then by module. When
    ''' todasDisciplinasModulos is False, only the pair idDisciplina and idModulo can produce a row.
    ''' anoLetivo feeds only the domain-name lookup.
    ''' </summary>
    Public Shared Function GetDataSourceProfissionalV2(ByVal idTurma As Integer, ByVal anoLetivo As Integer, Optional incluirAnoCurso As Boolean = False, Optional todasDisciplinasModulos As Boolean = True, Optional idDisciplina As Integer = 0, Optional idModulo As Integer = 0) As List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados)

        Dim turmaSvc As New InovarProfissionalDAL.DAL.TurmaService
        Dim cursoSvc As New CursoService
        Dim moduloSvc As New ModuloService
        Dim criteriosSvc As New CriteriosServices
        Dim oTurma As New Turma(idTurma)

        ' *BUSCAR AS DISCIPLINAS "1, 2, 3 ANO" DO CURSO "TURMA"
        Dim _ListIdTurmas As List(Of Integer) = turmaSvc.DaLista3TurmasCurso(idTurma, 1)
        ' The list must hold at least two ids, or indexing throws. With exactly two ids the second
        ' is also the last, so idTurma2Ano and idTurma3Ano get the same value.
        Dim idTurma1Ano As Integer = _ListIdTurmas.First
        Dim idTurma2Ano As Integer = _ListIdTurmas(1)
        Dim idTurma3Ano As Integer = _ListIdTurmas.Last
        ' Each flag is true when the requested class sits at that position. For example, with ids
        ' 10, 11, 12 and idTurma 11, only the second-year flag is set, so only subjects with zero
        ' second-year hours are dropped. If idTurma matches no position, no subject is removed.
        Dim mostra3Ano1AnoTurma As Boolean = (_ListIdTurmas.First = idTurma)
        Dim mostra3Ano2AnoTurma As Boolean = (_ListIdTurmas(1) = idTurma)
        Dim mostra3Ano3AnoTurma As Boolean = (_ListIdTurmas.Last = idTurma)

        ' *BUSCA A LISTA DAS DISCIPLINAS
        Dim listaDisciplinasCurso As List(Of DTODisciplinasCurso) = cursoSvc.PreencheDisciplinasCursoDisponivel(idTurma1Ano, idTurma2Ano, idTurma3Ano)

        ' *VERIFICA A EXISTENCIA DE DISCIPLINAS PARA CADA ANO.
        If mostra3Ano1AnoTurma = True Then listaDisciplinasCurso.RemoveAll(Function(x) x.Horas1Ano = 0)
        If mostra3Ano2AnoTurma = True Then listaDisciplinasCurso.RemoveAll(Function(x) x.Horas2Ano = 0)
        If mostra3Ano3AnoTurma = True Then listaDisciplinasCurso.RemoveAll(Function(x) x.Horas3Ano = 0)

        ' Filters the subject list on the subject id. An empty result gives an empty
        ' report.
        If todasDisciplinasModulos = False Then
            listaDisciplinasCurso = listaDisciplinasCurso.Where(Function(x) x.Fk_Disciplina = idDisciplina).ToList()
        End If

        Dim result As New List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados)

        ' *ORGANIZAÇÃO
        Dim Organizacao As New Relatorios.Alunos.Enums.Organizacao
        Organizacao = Relatorios.Alunos.Enums.Organizacao.Disciplina_Modulo

        '*CRITERIOS AVALIAÇÃO TODOS
        Dim criterios As List(Of CriteriosAvalV2) = InovarDal.DataAcessFactorys.CriteriosV2Factory.GetCriterios(oTurma.NumeroOfertaCurso, 0, AppItem.Profissional)
        Dim Dominios As Dictionary(Of Integer, String) = InovarServices.CriteriosDeAvaliacao.DominiosHelper.GetDominios(oTurma.NumeroOfertaCurso, anoLetivo, AppItem.Profissional)
        ' Subdomains are fetched only for the ids these criteria use, and the instrument lookup
        ' below searches only this list.
        Dim listaSubdominios As List(Of SubDominios) = InovarDal.DataAcessFactorys.CriteriosV2Factory.GetSubdominios(criterios.Select(Function(x) x.IDSubDominio).ToList())

        '* POPULAR

        '* Currículo
        Dim cursoRepo = New CurriculosService
        Dim pkCurso = cursoRepo.DaPKCursoPelaTurma(idTurma)

        Dim curriculoService = New CurriculosServiceNovoLayout

        For Each disciplina In listaDisciplinasCurso

            Dim oDisciplina = New MatrizCurricular(disciplina.IDMatrizCurricular)
            ' Modules get the same year-hours filter as subjects, so a module with no hours in the
            ' class's year never gets a row.
            Dim listaModulos = moduloSvc.DaListaModulosDisciplinaDisponivel(idTurma1Ano, idTurma2Ano, idTurma3Ano, disciplina.Fk_Disciplina, disciplina.IDMatrizCurricular, True)

            If mostra3Ano1AnoTurma = True Then listaModulos.RemoveAll(Function(x) x.Horas1Ano = 0)
            If mostra3Ano2AnoTurma = True Then listaModulos.RemoveAll(Function(x) x.Horas2Ano = 0)
            If mostra3Ano3AnoTurma = True Then listaModulos.RemoveAll(Function(x) x.Horas3Ano = 0)

            ' If the chosen module is not among this subject's remaining modules, the whole
            ' subject is skipped and adds no row.
            If todasDisciplinasModulos = False Then
                Dim listaAdd = listaModulos
                If Not listaAdd.Any(Function(x) x.Fk_Disciplina = idDisciplina AndAlso x.IDModulo = idModulo) Then
                    Continue For
                End If
            End If

            Dim currObj As New CriteriosServices.rDisciplina
            currObj.designacao = disciplina.NomeExtenso
            currObj.idDisciplina = disciplina.Fk_Disciplina
            currObj.idGrupo = oDisciplina.Fk_GrupoOpcaoDisciplinar

            ' These class-level values are rewritten for every subject that passes the check
            ' above, with the same inputs each time. If no subject passes, they keep whatever they
            ' held before the call.
            _anoTurma = (New InovarProfissionalDAL.DAL.TurmaService).DaNomeDaTurma(idTurma, False)
            _nomeCurso = InovarServices.GLOBAL_.Profissional.ProfissionalCursoService.GetNomeCursoPelaOfertaCurso(oTurma.NumeroOfertaCurso)
            ' se não mostrar todas as disciplinas & modulos, filtrar apenas a seleção
            If Not todasDisciplinasModulos Then
                ' Only modules matching both the chosen subject and module id are left, so
                ' normally at most one row comes from this subject.
                listaModulos = listaModulos.Where(Function(x) x.Fk_Disciplina = idDisciplina AndAlso x.IDModulo = idModulo).ToList
            End If

            For Each modulo In listaModulos

                Dim classDisciplina = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados
                With classDisciplina
                    .Disciplina = disciplina.NomeExtenso
                    .IsEnsinoBasico = False
                    .Modulo = modulo.Designacao
                    .Organizacao = Organizacao

                    Dim listCriteriosNEWModulo As New List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio)
                    ' Criteria are matched by Pk_ModuloCurricular here, while the selection filter
                    ' above compares IDModulo.
                    Dim criteriosMod = criterios.FindAll(Function(x) x.IDDisciplina = disciplina.Fk_Disciplina AndAlso x.IDGrupoOpcaoDisciplinar = oDisciplina.Fk_GrupoOpcaoDisciplinar AndAlso x.IDModulo = modulo.Pk_ModuloCurricular)
                    ' Distinct keeps first-seen order, so domains appear in the order of their
                    ' first criterion in the loaded list.
                    Dim dominiosTiposPorModulo = criteriosMod.Select(Function(x) x.IDDominio).Distinct

                    For Each dom In dominiosTiposPorModulo
                        ' Looks up the domain name by id, passing "SD" as the fallback text.
                        Dim domstr = Dictionaries.Try(Dominios, dom, "SD")
                        For Each y In criteriosMod.FindAll(Function(x) x.IDDominio = dom)
                            ' The domain label shows the sum of all period 1 weights to two
                            ' decimals. For example, weights 20 and 15.5 give "Name (35.50%)" in a
                            ' culture using a point. Peso1 takes only the first period 1 weight.
                            ' Each criterion's subdomain must be in listaSubdominios and must have
                            ' a period 1 weight, or the access throws. With no start date the
                            ' interval is empty. Without an end date the range ends empty.
                            Dim crita As New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio With
                                    {
                                    .Dominio = domstr & " (" & Format(y.Pesos.Where(Function(x) x.Periodo = 1).Sum(Function(x) x.Peso), "F2") & "%)",
                                    .InstrumentoDeAvaliacao = listaSubdominios.FirstOrDefault(Function(x) x.Id = y.IDSubDominio).Designacao,
                                    .IntervaloDeDatas = If(y.DataInico.HasValue = False, "", CStr(y.DataInico.Value) & " - " & If(y.DataFim.HasValue, CStr(y.DataFim.Value), "")),
                                    .Peso1 = y.Pesos.FirstOrDefault(Function(x) x.Periodo = 1).Peso
                                    }
                            listCriteriosNEWModulo.Add(crita)
                        Next
                    Next

                    ' A module with no matching criteria still gets a row, with an empty criteria
                    ' list.
                    .Criterios = listCriteriosNEWModulo
                End With
                result.Add(classDisciplina)
            Next

        Next

        Return result
    End Function

#End Region

#Region "IAmReportButton"

    ''' <summary>
    ''' Holds the report's selection parameters: the class list and chosen class, year, subject,
    ''' subject type, course offering, option group, module, school-year values, report id, class
    ''' name, the all-subjects flags and the application kind.
    ''' </summary>
    Private Class MyData
        Public Property IdsTurmas As List(Of Integer)
        Public Property IdTurma As Integer
        Public Property IdAno As Integer
        Public Property IdDisciplina As Integer
        Public Property IdTipoDisciplina As Integer
        Public Property IdOfertaCurso As Integer
        Public Property IdGrupoOpcaoDisciplinar As Integer
        Public Property IdModulo As Integer
        Public Property AnoLetivoPeriodoAtivo As Integer
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property IDRelatorio As String
        Public Property NomeTurma As String
        Public Property TodasAsDisciplinas As Boolean
        Public Property TodasDisciplinasModulos As Boolean
        Public Property Aplicacao As AppItem
    End Class

#End Region

#Region "Eventos"

#End Region

End Class
