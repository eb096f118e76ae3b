' Builds and shows the EB208 assessment-criteria report for one class, taking a MyData packet.
' _temCriteriosV2 chooses the data source: V2 criteria or semester criteria. Within each source,
' the application chooses between the Ensino Básico branch and the professional branch. Every
' branch keeps only the criteria of the active period and groups them by discipline. It then turns
' each discipline, or each discipline module, into a Dados row holding a list of Dados.Criterio.
' Along the way it sets the shared fields _isCEF, _anoTurma and _nomeCurso. At the end those
' fields and the rows feed the report header and table, which AddPage adds as a page.
Option Strict Off

Imports EnsinoBasico.Reports.Enums
Imports EnsinoBasico.Vars
Imports Faturacao
Imports Gizmox.WebGUI.Forms
Imports InovarAlunos.Common.Alunos
Imports InovarAlunos.Commons
Imports InovarAlunos.EmbeddedResources.KeysHelper
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Shared.App
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.Commons.Web.Controls
Imports InovarServices.CriteriosDeAvaliacao
Imports InovarServices.CriteriosV2
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.Semestres
Imports Relatorios.Alunos
Imports Telerik.Reporting
Imports Dados = Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados

Partial Public Class EB208
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' Expects param to be a MyData packet; DirectCast throws InvalidCastException for any other
    ''' type. Nothing is returned: the result is the page added at the end, or nothing at all when
    ''' no rows are built.
    ''' </summary>
    Private Sub GenerateRptDisciplinas(ByVal param As Object)
        Dim packet = DirectCast(param, MyData)
        Dim gto As New List(Of Dados)

        ' Only AppItem.EnsinoBasico counts as Ensino Básico; every other application goes through
        ' the professional branches below.
        Dim isEB1 As Boolean = packet.Aplicacao = AppItem.EnsinoBasico
        ' Assigning Nothing gives the enum its default value. It keeps that value unless a
        ' semester configuration is found for the class and an available organisation of a known
        ' type exists.
        Dim organizacao As Enums.Organizacao = Nothing

        ' Starts at the enum default and becomes JardimInfancia only when the school uses
        ' semesters for this year; the lookup on the next lines uses whichever value results.
        Dim tipoOrganizacao As InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao = Nothing
        If SingularCases.EscolaUsaSemestres(packet.AnoLetivo) Then
            tipoOrganizacao = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.JardimInfancia
        End If

        ' This value is passed only to the semester criteria service further down. It is replaced
        ' only for Ensino Básico when the lookup returns an id above zero.
        Dim idOrganizacaoSemestre As Integer = -999999
        Dim idOrganizacaoDoTipo As Integer = OrganizacaoFactory.GetIdByAnoLetivoETipo(packet.AnoLetivo, tipoOrganizacao)
        If idOrganizacaoDoTipo > 0 Then
            If isEB1 Then
                idOrganizacaoSemestre = idOrganizacaoDoTipo
            End If
        End If

        ' Stays 0 unless the class has a semester configuration; it is read only by the V2
        ' criteria calls.
        Dim idOrganizacao As Integer = 0
        If SingularCases.EscolaUsaSemestres(packet.AnoLetivo) Then
            ' Reads the class's extra data of type ConfigTurmaAvaliacaoSemestres through the
            ' service interface; Nothing means no configuration, and both organisation values then
            ' keep their defaults.
            Dim configSemestres = CType(New InovarServices.DadosExtraTurmaService(), InovarServices.IDadosExtraTurmaService).Get(Of ConfigTurmaAvaliacaoSemestres)(packet.IdTurma)
            If configSemestres IsNot Nothing Then
                idOrganizacao = configSemestres.IdOrganizacao
                Dim orgs = OrganizacaoFactory.GetByAnoLetivo(packet.AnoLetivo)


                ' JardimInfancia takes precedence over EscolaBasica when both are available;
                ' unavailable organisations are ignored, and with neither available organizacao
                ' keeps its default. Every Dados row copies this value.
                If orgs.FirstOrDefault(Function(x) x.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.JardimInfancia AndAlso x.Disponivel) IsNot Nothing Then
                    organizacao = Enums.Organizacao.JardimInfancia
                Else
                    If orgs.FirstOrDefault(Function(x) x.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.EscolaBasica AndAlso x.Disponivel) IsNot Nothing Then
                        organizacao = Enums.Organizacao.EscolaBasica
                    End If
                End If
            End If
        End If

        Dim lService As New CurriculosServiceNovoLayout
        Dim service As New InovarProfissionalDAL.DAL.CursoService()
        Dim sTurmaService As New InovarProfissionalDAL.DAL.TurmaService()


        ' Besides choosing the data source, _temCriteriosV2 also chooses the column header passed
        ' to the report at the end.
        If _temCriteriosV2 Then

            Dim criteriosTuple = InovarServices.CriteriosV2.Service.Get(packet.IdOfertaCurso, packet.AnoLetivo, idOrganizacao, packet.Aplicacao)
            Dim anos As New List(Of Integer)

            Dim disciplinasComCriterios As New Dictionary(Of Integer, List(Of CriteriosAvalV2))

            ' Groups criteria by IDDisciplina after keeping only the active period. When a single
            ' module was requested, only criteria of packet.IdModulo survive. Each group holds at
            ' least one criterion, so the .First calls in the loops below always find an element.
            If packet.TodasDisciplinasModulos Then
                disciplinasComCriterios = criteriosTuple.Where(Function(x) x.IDPeriodoLetivo = packet.AnoLetivoPeriodoAtivo).GroupBy(Function(x) x.IDDisciplina) _
                .ToDictionary(Function(x) x.Key,
                              Function(y) y.ToList)
            Else
                disciplinasComCriterios = criteriosTuple.Where(Function(x) x.IDPeriodoLetivo = packet.AnoLetivoPeriodoAtivo AndAlso x.IDModulo = packet.IdModulo).GroupBy(Function(x) x.IDDisciplina) _
                .ToDictionary(Function(x) x.Key,
                              Function(y) y.ToList)
            End If
            ' Per-curriculum cache of module helpers. It is filled only for CEF courses, so each
            ' curriculum's modules are loaded at most once per run.
            Dim disciplinaToModulos As New Dictionary(Of Integer, Dictionary(Of Integer, List(Of HelperDisciplinasCurriculo)))

            If isEB1 Then
                For Each kvp In disciplinasComCriterios
                    ' The key is the IDDisciplina used for grouping above. It is passed as a
                    ' discipline id to DaDisciplina and also compared with Anocurricular when
                    ' criteriosPorAno is filtered.
                    Dim AnoCurricular = kvp.Key

                    Dim disciplinaId = kvp.Value.First.IDDisciplina
                    Dim disciplinaNome = lService.DaDisciplina(AnoCurricular).NomeExtenso

                    ' The first criterion of the group supplies the curriculum for the whole
                    ' discipline; the other entries of the group are not read here.
                    Dim idCurriculo = kvp.Value.First.IDCurriculo


                    Dim curso = lService.DaCursoOficialDoCurso(idCurriculo)
                    Dim cService As New TurmaServiceNovoLayout()
                    Dim niveis = cService.VerificaNivel(curso.FK_NivelEnsino)

                    ' _isCEF is overwritten on each discipline, so after the loop it holds the
                    ' value for the last discipline processed.
                    Dim isCEFCurso As Boolean = niveis(InovarServices.EnsinoBasico.NivelEnsino.CEF)
                    _isCEF = isCEFCurso

                    ' Cleared so that the year text built at the end is just
                    ' packet.AnoLetivoTexto, with no class-year suffix.
                    _anoTurma = ""
                    _nomeCurso = curso.Nome

                    ' Loads every criterion of the curriculum for the year and organisation; this
                    ' runs again for each discipline in the loop.
                    Dim criterios = CriteriosV2Factory.GetCriterios(idCurriculo, packet.AnoLetivo, idOrganizacao, AppItem.EnsinoBasico, packet.IdAno)

                    Dim dominios = InovarServices.CriteriosDeAvaliacao.DominiosHelper.GetDominios(idCurriculo, packet.AnoLetivo, AppItem.EnsinoBasico)
                    ' The subdomains are fetched once for all criteria of the curriculum and
                    ' searched later by Pk_SubDominio to fill InstrumentoDeAvaliacao.
                    Dim subDominios = CriteriosV2Factory.GetSubdominios(criterios.[Select](Function(x) x.IDSubDominio).ToList)

                    ' When no criterion has this Anocurricular, the If below is skipped and the
                    ' discipline produces no row.
                    Dim criteriosPorAno = criterios.FindAll(Function(x) x.Anocurricular = AnoCurricular)
                    Dim modulosDasDisciplinas As List(Of Integer) = Nothing
                    If criteriosPorAno.Any Then
                        ' Distinct module ids of the matching criteria. For a single-module
                        ' request the list shrinks to packet.IdModulo and may become empty, giving
                        ' no rows.
                        modulosDasDisciplinas = criteriosPorAno.[Select](Function(x) x.IDModulo).Distinct.ToList

                        If Not packet.TodasDisciplinasModulos Then
                            modulosDasDisciplinas = modulosDasDisciplinas.Where(Function(x) x = packet.IdModulo).ToList
                        End If
                        Dim mods As Dictionary(Of Integer, List(Of HelperDisciplinasCurriculo)) = Nothing
                        'se não encontrou para esse curriculo, carrega
                        If isCEFCurso AndAlso Not disciplinaToModulos.TryGetValue(idCurriculo, mods) Then
                            'carrega modulos especificos
                            mods = InovarServices.CriteriosV2.Service.GetDisciplinasAnosCurriculoHelper(idCurriculo, packet.AnoLetivo, False, AppItem.EnsinoBasico)
                            'dicionario de uma lista. a primeira é onde tem os modulos
                            disciplinaToModulos(idCurriculo) = mods
                        End If

                        For Each item In modulosDasDisciplinas
                            Dim modulo = item
                            Dim newDisciplina As New Dados
                            Dim mStr As String = ""
                            If isCEFCurso Then
                                ' Uses the first list among the dictionary values; the module name
                                ' comes from the entry with the same IDModulo. When nothing
                                ' matches, mStr stays "" and the row shows no module.
                                Dim modulos = mods.Values.FirstOrDefault

                                If modulos IsNot Nothing AndAlso modulos.Any Then
                                    Dim m = modulos.FirstOrDefault(Function(x) x.IDModulo = modulo)
                                    If m IsNot Nothing Then
                                        mStr = m.Modulo
                                    End If
                                End If
                            End If

                            newDisciplina.Disciplina = disciplinaNome
                            ' A CEF course is not flagged as Ensino Básico even inside the Ensino
                            ' Básico application.
                            newDisciplina.IsEnsinoBasico = isEB1 AndAlso Not isCEFCurso

                            newDisciplina.Modulo = mStr
                            newDisciplina.Organizacao = organizacao

                            Dim criteriosdto As New List(Of Dados.Criterio)

                            ' Domains and criteria come from criteriosPorAno and are not filtered
                            ' by module, so every module row built for this discipline lists the
                            ' same criteria.
                            Dim idDominios = criteriosPorAno.[Select](Function(x) x.IDDominio).Distinct

                            For Each itemDom In idDominios
                                Dim dominio = dominios(itemDom)

                                Dim criteriosDoDominio = criteriosPorAno.FindAll(Function(x) x.IDDominio = itemDom)

                                For Each itemCrit In criteriosDoDominio
                                    Dim criterio = itemCrit

                                    Dim criteriodto As New Dados.Criterio
                                    criteriodto.Dominio = dominio

                                    Dim periodos = criterio.Pesos.[Select](Function(x) x.Periodo).ToList

                                    ' Sums Peso over every criterion of the domain and appends the
                                    ' total, two decimals, to the domain name of each of its rows.
                                    ' For example, weights 25 and 35 give "(60.00%)" on both rows.
                                    Dim porcentagem As Double = criteriosDoDominio.Sum(Function(x) x.Peso)

                                    ' The period-1 weight is set whenever the criterion has a
                                    ' period-1 entry. Periods 2 to 4 are set only for non-CEF
                                    ' courses, so CEF rows show just the first weight; any period
                                    ' above 4 is not shown.
                                    If periodos.Contains(1) Then
                                        criteriodto.Peso1 = itemCrit.PesoDoPeriodo(1)
                                    End If
                                    If periodos.Contains(2) AndAlso Not isCEFCurso Then
                                        criteriodto.Peso2 = itemCrit.PesoDoPeriodo(2)
                                    End If
                                    If periodos.Contains(3) AndAlso Not isCEFCurso Then
                                        criteriodto.Peso3 = itemCrit.PesoDoPeriodo(3)
                                    End If
                                    If periodos.Contains(4) AndAlso Not isCEFCurso Then
                                        criteriodto.Peso4 = itemCrit.PesoDoPeriodo(4)
                                    End If

                                    criteriodto.Dominio += " (" & Format(porcentagem, "F2") & "%)"
                                    criteriodto.InstrumentoDeAvaliacao = subDominios.FirstOrDefault(Function(x) x.Pk_SubDominio = itemCrit.IDSubDominio).Designacao
                                    ' A start date alone gives "start - ". No start date gives ""
                                    ' even when an end date exists. The dates become text through
                                    ' string conversion in the current culture.
                                    criteriodto.IntervaloDeDatas =
                                        If(itemCrit.DataInico.HasValue, (itemCrit.DataInico.Value & " - " & If(itemCrit.DataFim.HasValue, CStr(itemCrit.DataFim.Value), "")), "")

                                    criteriosdto.Add(criteriodto)
                                Next
                            Next

                            newDisciplina.Criterios = criteriosdto
                            gto.Add(newDisciplina)
                        Next
                    End If

                Next
            Else
                ' In the professional branch the criteria and domains of the whole offer are
                ' loaded once before the loop, not per discipline.
                Dim criterios = CriteriosV2Factory.GetCriterios(packet.IdOfertaCurso, 0, AppItem.Profissional)
                Dim dominios = InovarServices.CriteriosDeAvaliacao.DominiosHelper.GetDominios(packet.IdOfertaCurso, packet.AnoLetivo, AppItem.Profissional)

                Dim subDominios = CriteriosV2Factory.GetSubdominios(criterios.[Select](Function(x) x.IDSubDominio).ToList)
                For Each itemAno In disciplinasComCriterios
                    Dim ano = itemAno.Key
                    ' The dictionary key is the discipline id; it is used both to fetch the
                    ' discipline name and to list its modules.
                    Dim infoDisciplina As DTODisciplina = service.GetInfoDisciplina(ano)
                    Dim hc = itemAno.Value.First
                    Dim grupoOpcaoID = hc.IDGrupoOpcaoDisciplinar
                    Dim idCurso As Integer = hc.IDCurriculo

                    ' Modules of the offer for this discipline and option group. A discipline with
                    ' no modules is skipped entirely.
                    Dim modulos = InovarServices.GLOBAL_.Profissional.ProfissionalCursoService.GetListaModulosProfissional(packet.IdOfertaCurso, ano, grupoOpcaoID, False, packet.AnoLetivo, False, False)
                    If modulos.Any Then
                        _anoTurma = ""
                        _nomeCurso = InovarServices.GLOBAL_.Profissional.ProfissionalCursoService.GetNomeCursoPelaOfertaCurso(idCurso)


                        ' Narrowed to the requested module when not all modules are wanted; an
                        ' empty result yields no rows for the discipline.
                        If Not packet.TodasDisciplinasModulos Then
                            modulos = modulos.Where(Function(x) x.Pk_ModuloCurricular = packet.IdModulo).ToList
                        End If

                        For Each itemMod In modulos
                            Dim mod_ = itemMod
                            Dim newDisciplina As New Dados

                            newDisciplina.Disciplina = infoDisciplina._NomeDisciplina

                            newDisciplina.IsEnsinoBasico = isEB1

                            newDisciplina.Modulo = mod_.Designacao
                            newDisciplina.Organizacao = organizacao

                            ' A module row is added only when the module has criteria with at
                            ' least one domain. That test uses every period, so a module whose
                            ' criteria all belong to other periods still gets a row with an empty
                            ' criteria list.
                            Dim criteriosDaDisciplina = criterios.FindAll(Function(x) x.IDModulo = mod_.Pk_ModuloCurricular)

                            Dim idDominios = criteriosDaDisciplina.[Select](Function(x) x.IDDominio).Distinct.ToList
                            If idDominios IsNot Nothing AndAlso idDominios.Any Then

                                Dim criteriosdto As New List(Of Dados.Criterio)

                                Dim dominiosDaDisciplina = criteriosDaDisciplina.FindAll(Function(x) x.IDPeriodoLetivo = packet.AnoLetivoPeriodoAtivo).ToList

                                ' One report row per criterion of the active period, each
                                ' repeating its domain name and the domain's total.
                                For Each itemDominioCriterio In dominiosDaDisciplina
                                    Dim dominio = itemDominioCriterio

                                    ' Try takes "SD" as a second argument alongside the domain id,
                                    ' and its result is used as the domain name.
                                    Dim nomeDominio = dominios.Try(dominio.IDDominio, "SD")
                                    ' This total sums the period-1 weight over the criteria of
                                    ' this domain in this period. So every row of the domain
                                    ' shows the same figure: weights 30 and 40 in one domain
                                    ' give "(70.00%)" on both rows, with the
                                    ' decimal mark following the current culture.
                                    Dim porcentagem = dominiosDaDisciplina.Where(Function(x) x.IDDominio = dominio.IDDominio).Sum(Function(x) x.PesoDoPeriodo(1))

                                    Dim criteriodto As New Dados.Criterio
                                    criteriodto.Dominio = nomeDominio & " (" & Format(porcentagem, "F2") & "%)"

                                    ' Matches the criterion's IDSubDominio against Pk_SubDominio
                                    ' to get the designation shown as the instrument.
                                    criteriodto.InstrumentoDeAvaliacao = subDominios.FirstOrDefault(Function(x) x.Pk_SubDominio = itemDominioCriterio.IDSubDominio).Designacao

                                    criteriodto.IntervaloDeDatas =
                                        If(itemDominioCriterio.DataInico.HasValue, (itemDominioCriterio.DataInico.Value & " - " & If(itemDominioCriterio.DataFim.HasValue, CStr(itemDominioCriterio.DataFim.Value), "")), "")

                                    ' Only the period-1 weight is shown in this branch; the other
                                    ' periods are never set.
                                    criteriodto.Peso1 = itemDominioCriterio.Pesos.FirstOrDefault(Function(x) x.Periodo = 1).Peso

                                    criteriosdto.Add(criteriodto)
                                Next

                                newDisciplina.Criterios = criteriosdto
                                gto.Add(newDisciplina)
                            End If

                        Next


                    End If
                Next
            End If

        Else

            ' The semester service receives idOrganizacaoSemestre instead of the idOrganizacao
            ' used by the V2 calls.
            Dim criteriosDeAvaliacaoPorSemestre = InovarServices.Semestres.Criterios.Service.Get(packet.IdOfertaCurso, packet.AnoLetivo, idOrganizacaoSemestre, packet.Aplicacao)
            Dim disciplinasComCriterios As New Dictionary(Of Integer, List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres))

            'as disciplinas tem criterios cadastrados
            'pelos semestres, pode ter as disciplinas divididas
            'mas pode ter so em um semestre.
            'portanto, fazendo um dictionary<disciplina,lista de criterio>
            'teremos apenas as disciplinas possiveis, independente se 
            'o curso não é em semestres. porque o objeto de edição
            'so pode ser de um curso em semestres
            'em qualquer criterio
            Dim anos As New List(Of Integer)

            ' Same grouping and filtering as in the V2 branch: active period only, and a single
            ' module when requested.
            If packet.TodasDisciplinasModulos Then
                disciplinasComCriterios = criteriosDeAvaliacaoPorSemestre.Where(Function(x) x.IDPeriodoLetivo = packet.AnoLetivoPeriodoAtivo).GroupBy(Function(x) x.IDDisciplina) _
                .ToDictionary(Function(x) x.Key,
                              Function(y) y.ToList)
            Else
                disciplinasComCriterios = criteriosDeAvaliacaoPorSemestre.Where(Function(x) x.IDPeriodoLetivo = packet.AnoLetivoPeriodoAtivo AndAlso x.IDModulo = packet.IdModulo).GroupBy(Function(x) x.IDDisciplina) _
                .ToDictionary(Function(x) x.Key,
                              Function(y) y.ToList)
            End If


            ' In the semester Ensino Básico branch each discipline gives exactly one row with an
            ' empty module, whatever modules its criteria have.
            If isEB1 Then
                For Each itemAno In disciplinasComCriterios
                    Dim anoCurricular = itemAno.Key
                    ' Only the first entry of the group is read: it supplies the discipline name,
                    ' the curriculum and the domains for the row.
                    Dim criterio = itemAno.Value.First


                    Dim nome_Disciplina = criterio.Disciplina
                    Dim idCurriculo As Integer = criterio.IDCurriculo


                    Dim curso = lService.DaCursoOficialDoCurso(idCurriculo)
                    ' Same CEF check as in the V2 branch; the result is again stored in _isCEF and
                    ' so reflects the last discipline.
                    Dim isCEFCurso = (New TurmaServiceNovoLayout()).VerificaNivel(curso.FK_NivelEnsino)(InovarServices.EnsinoBasico.NivelEnsino.CEF)
                    _isCEF = isCEFCurso

                    _anoTurma = ""
                    _nomeCurso = curso.Nome

                    Dim newDisciplina As New Dados
                    newDisciplina.Disciplina = nome_Disciplina
                    newDisciplina.IsEnsinoBasico = isEB1 AndAlso Not isCEFCurso
                    newDisciplina.Modulo = ""

                    newDisciplina.Organizacao = organizacao

                    newDisciplina.Criterios = New List(Of Dados.Criterio)
                    'marcação, para cada dominio que existir
                    'nos dominios de algum instrumento que exista

                    If (criterio.Dominios.SelectMany(Function(x) x.Instrumentos).Any) Then
                        criterio.Dominios.ForEach(Sub(y)
                                                      'para cada instrumento dentro do dominio do semestre
                                                      For Each z In y.Instrumentos
                                                          Dim x = z

                                                          Dim nomeDoDominio = y.Dominio
                                                          Dim instrumento = x.Instrumento

                                                          ' Semester rows show the plain domain name, with no
                                                          ' percentage and no weights.
                                                          Dim criterioDto = New Dados.Criterio With {
                                                        .InstrumentoDeAvaliacao = instrumento,
                                                        .Dominio = nomeDoDominio
                                                    }


                                                          ' The date range is set only when both dates exist;
                                                          ' otherwise IntervaloDeDatas keeps its default.
                                                          If (x.DataInicio IsNot Nothing AndAlso x.DataFim IsNot Nothing) Then
                                                              criterioDto.IntervaloDeDatas = x.DataInicio & " - " & x.DataFim
                                                          End If

                                                          newDisciplina.Criterios.Add(criterioDto)
                                                      Next

                                                  End Sub)

                        gto.Add(newDisciplina)
                    End If
                Next
            Else
                For Each itemAno In disciplinasComCriterios
                    Dim anoCurricular = itemAno.Key
                    Dim criterio = itemAno.Value.First
                    Dim grupoOpcaoID = criterio.IDGrupoOpcaoDisciplinar
                    Dim idCurso As Integer = criterio.IDCurriculo

                    ' The call is the same as in the V2 professional branch except that the last
                    ' two arguments are True instead of False.
                    Dim modulos = InovarServices.GLOBAL_.Profissional.ProfissionalCursoService.GetListaModulosProfissional(packet.IdOfertaCurso, anoCurricular, grupoOpcaoID, False, packet.AnoLetivo, True, True)

                    If modulos.Any Then
                        ' The order of this list sets the order of the rows below. Modules not in
                        ' the list get IndexOf −1 and sort first, but then find no module and
                        ' produce no row.
                        Dim idsModulos = modulos.Select(Function(x) x.Pk_ModuloCurricular).ToList

                        _anoTurma = ""
                        _nomeCurso = InovarServices.GLOBAL_.Profissional.ProfissionalCursoService.GetNomeCursoPelaOfertaCurso(idCurso)

                        ' Unlike the Ensino Básico semester branch, every criterion of the group
                        ' is read here, each giving its own row.
                        For Each crit In itemAno.Value.OrderBy(Function(x) idsModulos.IndexOf(x.IDModulo))

                            ' Keeps every criterion when all modules are wanted, otherwise only
                            ' those of packet.IdModulo.
                            If packet.TodasDisciplinasModulos OrElse crit.IDModulo = packet.IdModulo Then
                                Dim idModulo = crit.IDModulo
                                Dim modulo_ = modulos.FirstOrDefault(Function(x) x.Pk_ModuloCurricular = idModulo)
                                ' A criterion whose module is absent from the professional module
                                ' list is skipped.
                                If modulo_ IsNot Nothing Then

                                    Dim newDisciplina As New Dados
                                    newDisciplina.Disciplina = crit.Disciplina
                                    newDisciplina.IsEnsinoBasico = isEB1
                                    newDisciplina.Modulo = modulo_.Designacao

                                    newDisciplina.Organizacao = organizacao

                                    newDisciplina.Criterios = New List(Of Dados.Criterio)
                                    'marcação, para cada dominio que existir
                                    'nos dominios de algum instrumento que exista

                                    If (crit.Dominios.SelectMany(Function(x) x.Instrumentos).Any) Then
                                        crit.Dominios.ForEach(Sub(z)
                                                                  'para cada instrumento dentro do dominio do semestre
                                                                  For Each w In z.Instrumentos
                                                                      Dim k = w

                                                                      Dim nomeDoDominio = z.Dominio
                                                                      Dim instrumento = k.Instrumento

                                                                      Dim criterioDto = New Dados.Criterio With {
                                                                    .InstrumentoDeAvaliacao = instrumento,
                                                                    .Dominio = nomeDoDominio
                                                                }


                                                                      If (k.DataInicio IsNot Nothing AndAlso k.DataFim IsNot Nothing) Then
                                                                          criterioDto.IntervaloDeDatas = k.DataInicio & " - " & k.DataFim
                                                                      End If

                                                                      newDisciplina.Criterios.Add(criterioDto)
                                                                  Next

                                                              End Sub)
                                        ' As in the Ensino Básico branch, a module row is kept
                                        ' only when one of its domains has an instrument.
                                        gto.Add(newDisciplina)
                                    End If
                                End If
                            End If
                        Next

                    End If
                Next
            End If

        End If

        ' With no rows, no report is built and no page is added.
        If gto.Count = 0 Then Exit Sub

        ' Every branch that adds a row first sets _anoTurma to "", so when this line runs the text
        ' is just packet.AnoLetivoTexto.
        Dim anoTexto = If(String.IsNullOrWhiteSpace(_anoTurma), packet.AnoLetivoTexto, String.Format("{0} - {1}", packet.AnoLetivoTexto, _anoTurma))

        ' _nomeCurso holds the course name set by the last discipline that reached the naming
        ' step.
        Dim dto As New Relatorios.Alunos.EB208_CriteriosAvaliacao.Construtor() With {
            .AnoLetivo = anoTexto,
            .IDRelatorio = "EB208",
            .NomeTurma = packet.NomeTurma,
            .Curso = _nomeCurso
        }
        Dim rpt As New Relatorios.Alunos.EB208_CriteriosAvaliacao(dto)
        ' V2 criteria label the column "Subdomínio/Competência"; semester criteria label it
        ' "Instrumento de avaliação".
        rpt.SetToSubTabelaCriteriosAvaliacao(gto, If(_temCriteriosV2, "Subdomínio/Competência", "Instrumento de avaliação"))

        ' Adds the report as a page, passing _tipo and False.
        AddPage(rpt, _tipo, False)
    End Sub

End Class
