' Builds the rows of a report on a class's assessment criteria, with one row per discipline (or
' per discipline and module) that holds its list of criteria. GetDataSourceV2 reads criteria for
' the class's course and school year, groups them by module and domain, and fills the per-period
' weights. It also writes the _isCEF, _anoTurma and _nomeCurso fields, so those fields reflect the
' most recent call. GetDataSourceProfissional works through the three classes of a course. It
' keeps the disciplines and modules that have hours in the given class's year and reads the
' semester criteria of each module into a single row per discipline.
Imports InovarDal
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.Semestres
Imports Alunos = Relatorios.Alunos

Partial Public Class EB208 : Inherits ButtonTelerik : Implements IAmReportButton

    ''' <summary>
    ''' Integer parameters declared as Optional Nothing default to 0. This matters for periodo,
    ''' whose weight is summed at the domain label, and for idDisciplina, idTipoDisciplina and
    ''' idModulo when todasDisciplinasModulos is False.
    ''' </summary>
    Public Shared Function GetDataSourceV2(idTurma As Integer, todasAsDisciplinas As Boolean, anoLetivo As Integer, Optional incluirAnoCurso As Boolean = False, Optional todasDisciplinasModulos As Boolean = True, Optional idDisciplina As Integer = Nothing, Optional idTipoDisciplina As Integer = Nothing, Optional idModulo As Integer = Nothing, Optional periodo As Integer = Nothing) As List(Of Alunos.EB208_CriteriosAvaliacao.Dados)

        Dim result As New List(Of Alunos.EB208_CriteriosAvaliacao.Dados)

        Dim dscService As New TurmaServiceNovoLayout
        ' The flag passed here is the inverse of todasAsDisciplinas.
        Dim lDisciplinas = dscService.DaListaDeDisciplinasNaTurma(idTurma, Not todasAsDisciplinas, True)
        If Not todasDisciplinasModulos Then
            ' When one discipline is requested, a row survives only if both its table id and its
            ' group id match. If nothing matches, the result is an empty list.
            lDisciplinas = lDisciplinas.Where(Function(x) x.IDTabelaDisciplina = idDisciplina And x.ID_GrupoDisciplina = idTipoDisciplina).ToList()
        End If

        ' These stay 0 and the enum default unless the class uses semesters and has a stored
        ' configuration. The 0 is then passed on to the criteria lookup.
        Dim idOrganizacao As Integer = 0
        Dim organizacao As Alunos.Enums.Organizacao = Nothing

        Dim l_periodos As New List(Of Integer)
        If MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurma) Then
            Dim servDadosExtraTurma As IDadosExtraTurmaService = New DadosExtraTurmaService
            Dim configTurmaAvaliacao = servDadosExtraTurma.[Get](Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)

            If configTurmaAvaliacao IsNot Nothing Then
                idOrganizacao = configTurmaAvaliacao.IdOrganizacao

                Dim organz = DataAcessFactorys.OrganizacaoFactory.GetById(idOrganizacao)

                ' An organization type other than these two leaves organizacao at its default
                ' value.
                If organz.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Periodos Then
                    organizacao = Alunos.Enums.Organizacao.Periodos
                End If
                If organz.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Semestres Then
                    organizacao = Alunos.Enums.Organizacao.Semestres
                End If

                For Each per In configTurmaAvaliacao.Periodos.Where(Function(x) x.Intercalar = 0).OrderBy(Function(x) x.Inicio)
                    l_periodos.Add(per.Id)
                Next
            End If
        End If

        Dim anoVal = (New TurmaService).DaIDAnoPeloIDTurma(idTurma)
        Dim idCursoVal = (New CurriculosService).DaPKCursoPelaTurma(idTurma)
        ' Criteria are read for the course, the school year, the organization and the class's
        ' year. Every later grouping works on this single list.
        Dim criterios = DataAcessFactorys.CriteriosV2Factory.GetCriterios(idCursoVal, anoLetivo, idOrganizacao, InovarMais.Core.Shared.AppItem.Profissional, anoVal)

        'dominios da turma
        Dim lDominios = InovarServices.CriteriosDeAvaliacao.DominiosHelper.GetDominios(idCursoVal, anoLetivo, InovarMais.Core.Shared.AppItem.Profissional)
        ' Subdomains are loaded once for every criterion, so the instrument names can be looked up
        ' in memory inside the loop.
        Dim subs = DataAcessFactorys.CriteriosV2Factory.GetSubdominios(criterios.Select(Function(x) x.IDSubDominio).ToList())


        Dim srvCurso = New CurriculosServiceNovoLayout
        Dim nomeCurso = (New TurmaService).DaNomeAnoTurma(idTurma)
        Dim curso = srvCurso.DaCursoOficialDoCurso(idCursoVal)
        Dim isCef = New TurmaServiceNovoLayout().VerificaNivel(curso.FK_NivelEnsino)(NivelEnsino.CEF)
        _isCEF = isCef
        ' For a regular course, a class name such as "7" gives "7 ano". A CEF course uses the
        ' level abbreviation instead.
        _anoTurma = If(isCef, curso.AbreviaturaNivelEnsino, nomeCurso & " ano")
        _nomeCurso = curso.Nome
        ' The curriculum structure is built only for CEF courses. It stays Nothing otherwise and
        ' is read only inside the isCef branch below.
        Dim estruturasCurriculo = If(isCef, CriteriosV2.Service.GetDisciplinasAnosCurriculoHelper(idCursoVal, anoLetivo, False, InovarMais.Core.Shared.AppItem.Profissional), Nothing)
        For Each dsc In lDisciplinas
            Dim criteriosDisciplina = criterios.FindAll(Function(x) x.IDDisciplina = dsc.IDTabelaDisciplina)

            ' A discipline with no criteria produces no row at all.
            If criteriosDisciplina.Any Then

                ' Each distinct module among the discipline's criteria becomes its own report row.
                Dim modulosAlunos As List(Of Integer) = criteriosDisciplina.Select(Function(x) x.IDModulo).Distinct().ToList()
                If Not todasDisciplinasModulos Then
                    ' With a single requested module, a discipline whose criteria lack that module
                    ' yields no rows.
                    modulosAlunos = modulosAlunos.Where(Function(x) x = idModulo).ToList()
                End If

                For Each mod_aux In modulosAlunos
                    ' idModulo is overwritten with the current module because the lookup lambda
                    ' below reads it.
                    idModulo = mod_aux
                    Dim itemCA As New Alunos.EB208_CriteriosAvaliacao.Dados

                    Dim modulo As String = ""
                    If isCef Then
                        ' Only the first curriculum year in the structure is consulted for the
                        ' module name. If no entry matches, the name stays empty.
                        Dim estruturaAno = estruturasCurriculo.Values.FirstOrDefault()
                        If estruturaAno IsNot Nothing AndAlso estruturaAno.Any() Then
                            Dim disciplinaNoAno = estruturaAno.FirstOrDefault(Function(x) x.IDModulo = idModulo)
                            If disciplinaNoAno IsNot Nothing Then modulo = disciplinaNoAno.Modulo
                        End If
                    End If

                    itemCA.Disciplina = dsc.NomeExtenso
                    itemCA.IsEnsinoBasico = Not isCef
                    itemCA.Modulo = modulo
                    itemCA.Organizacao = organizacao

                    Dim lCriterios As New List(Of Alunos.EB208_CriteriosAvaliacao.Dados.Criterio)

                    ' Domains are taken in order of first appearance within the current module.
                    ' Each domain's criteria are then listed together.
                    For Each domId In criteriosDisciplina.Where(Function(x) x.IDModulo = mod_aux).Select(Function(x) x.IDDominio).Distinct()

                        ' The domain label is looked up by domain id in the course's domain
                        ' collection.
                        Dim dominio = lDominios(domId)

                        For Each crtr In criteriosDisciplina.FindAll(Function(x) x.IDDominio = domId AndAlso x.IDModulo = mod_aux)
                            Dim crit = New Alunos.EB208_CriteriosAvaliacao.Dados.Criterio
                            crit.Dominio = dominio
                            crit.InstrumentoDeAvaliacao = subs.FirstOrDefault(Function(x) x.IDSubDominio = crtr.IDSubDominio).Designacao
                            ' A missing end date leaves the end of the range empty. The dates
                            ' are joined using the current culture's date format.
                            crit.IntervaloDeDatas = If(crtr.DataInico.HasValue, crtr.DataInico.Value & " - " & If(crtr.DataFim.HasValue, CStr(crtr.DataFim.Value), ""), "")

                            ' These are the periods for which this criterion has a stored weight.
                            ' Only those periods get a value below.
                            Dim l_pesosP_aux = crtr.Pesos.Select(Function(z) z.Periodo).ToList()

                            If l_pesosP_aux.Contains(1) Then
                                crit.Peso1 = crtr.PesoDoPeriodo(1)
                            End If

                            ' CEF courses report only the first period's weight. For example, a
                            ' CEF criterion weighted in periods 1 and 2 fills Peso1 only.
                            If l_pesosP_aux.Contains(2) AndAlso Not isCef Then
                                crit.Peso2 = crtr.PesoDoPeriodo(2)
                            End If

                            If l_pesosP_aux.Contains(3) AndAlso Not isCef Then
                                crit.Peso3 = crtr.PesoDoPeriodo(3)
                            End If

                            If l_pesosP_aux.Contains(4) AndAlso Not isCef Then
                                crit.Peso4 = crtr.PesoDoPeriodo(4)
                            End If

                            ' The percentage added to the label sums the periodo weight over every
                            ' criterion of the discipline, across all its modules and domains. For
                            ' example, weights of 20, 30 and 50 give " (100%)".
                            crit.Dominio &= " (" & criteriosDisciplina.Sum(Function(x) x.PesoDoPeriodo(periodo)) & "%)"

                            lCriterios.Add(crit)
                        Next
                    Next

                    itemCA.Criterios = lCriterios

                    result.Add(itemCA)
                Next
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns one row per discipline, with the criteria of all its modules merged. Modulo is left
    ''' empty and Organizacao at its default value.
    ''' </summary>
    Public Shared Function GetDataSourceProfissional(idTurma As Integer, anoLetivo As Integer) As List(Of Alunos.EB208_CriteriosAvaliacao.Dados)
        Dim turmaService As New InovarProfissionalDAL.DAL.TurmaService
        Dim cursoService As New InovarProfissionalDAL.DAL.CursoService
        Dim moduloService As New InovarProfissionalDAL.DAL.ModuloService
        Dim criteriosService As New InovarProfissionalDAL.CriteriosServices

        ' The first, second and last entries are read, so this list must hold at least two ids.
        ' The isT flags record which of the three years the given class is.
        Dim idsTurmas = turmaService.DaLista3TurmasCurso(idTurma, 1)
        Dim idT1 As Integer = idsTurmas.First()
        Dim idT2 As Integer = idsTurmas(1)
        Dim idT3 As Integer = idsTurmas.Last()
        Dim isT1 As Boolean = idsTurmas.First() = idTurma
        Dim isT2 As Boolean = idsTurmas(1) = idTurma
        Dim isT3 As Boolean = idsTurmas.Last() = idTurma

        Dim disciplinas = cursoService.PreencheDisciplinasCursoDisponivel(idT1, idT2, idT3)

        ' A discipline with zero hours in the given class's year is dropped. For example, if
        ' idTurma is the second class, disciplines with Horas2Ano = 0 are removed.
        If isT1 Then
            disciplinas.RemoveAll(Function(x) x.Horas1Ano = 0)
        End If
        If isT2 Then
            disciplinas.RemoveAll(Function(x) x.Horas2Ano = 0)
        End If
        If isT3 Then
            disciplinas.RemoveAll(Function(x) x.Horas3Ano = 0)
        End If

        Dim result = New List(Of Alunos.EB208_CriteriosAvaliacao.Dados)()

        ' Nothing in this method assigns organizacao, so every row carries the enum's default
        ' value.
        Dim organizacao As Alunos.Enums.Organizacao = Nothing


        For Each disc In disciplinas

            Dim matriz = New InovarProfissionalDAL.DAL.MatrizCurricular(disc.IDMatrizCurricular)
            ' Modules are filtered by the same year-hours rule as the disciplines above.
            Dim disciplinasModulosOficiais = moduloService.DaListaModulosDisciplinaDisponivel(idT1, idT2, idT3, disc.Fk_Disciplina, disc.IDMatrizCurricular, True)
            If isT1 Then
                disciplinasModulosOficiais.RemoveAll(Function(x) x.Horas1Ano = 0)
            End If
            If isT2 Then
                disciplinasModulosOficiais.RemoveAll(Function(x) x.Horas2Ano = 0)
            End If
            If isT3 Then
                disciplinasModulosOficiais.RemoveAll(Function(x) x.Horas3Ano = 0)
            End If

            ' One model "Disciplina" per "Disciplina" :
            Dim disciplina = New InovarProfissionalDAL.CriteriosServices.rDisciplina() With { _
                 .designacao = disc.NomeExtenso,
                 .idDisciplina = disc.Fk_Disciplina,
                 .idGrupo = matriz.Fk_GrupoOpcaoDisciplinar
            }

            ' One model "CriterioAvaliacao" per "Disciplina"
            Dim criterioAvaliacao = New Alunos.EB208_CriteriosAvaliacao.Dados()

            criterioAvaliacao.Disciplina = disc.NomeExtenso
            criterioAvaliacao.IsEnsinoBasico = False
            criterioAvaliacao.Modulo = ""
            criterioAvaliacao.Organizacao = organizacao

            Dim lCriterios As New List(Of Alunos.EB208_CriteriosAvaliacao.Dados.Criterio)

            For Each dsc_modulo In disciplinasModulosOficiais

                ' Criteria are fetched separately for each remaining module of the discipline,
                ' using the given class and the discipline's group from its curriculum matrix.
                Dim anosCriteriosSemestre As List(Of InovarDal.IdentOrmModel.CriteriosSemestre.AnosCriteriosAvaliacaoSemestres) = (InovarServices.Semestres.Criterios.Service.GetCriteriosDaTurmaDisciplina(idTurma, disc.Fk_Disciplina, 0, matriz.Fk_GrupoOpcaoDisciplinar, anoLetivo, -999999, dsc_modulo.FK_ModuloCurricular, InovarMais.Core.Shared.AppItem.Ensinobasico))


                'dominios da disciplina
                For Each anoCriterio As InovarDal.IdentOrmModel.CriteriosSemestre.AnosCriteriosAvaliacaoSemestres In anosCriteriosSemestre
                    ' Years that have no domains add nothing to the row.
                    If anoCriterio.Dominios.Any Then
                        For Each dom As InovarDal.IdentOrmModel.CriteriosSemestre.DominiosCriteriosAvaliacaoSemestres In anoCriterio.Dominios
                            'sub dominios do dominio
                            For Each SubDom In dom.Instrumentos
                                ' Each instrument of a domain becomes one criterion. Only the
                                ' period 1 weight is copied into Peso1, Peso4 is set to 0, and
                                ' Peso2 and Peso3 are left unset.
                                Dim crit As New Alunos.EB208_CriteriosAvaliacao.Dados.Criterio

                                ' A weight of 12.5 formats as "12.50", with the current culture's
                                ' decimal separator. A domain "Testes" would then read "Testes
                                ' (12.50%)".
                                crit.Dominio = dom.Dominio + " (" & Format(dom.Peso, "F2") & "%)"
                                crit.InstrumentoDeAvaliacao = SubDom.Instrumento
                                ' A missing start date leaves the range empty, and a missing end
                                ' date leaves the part after the dash empty.
                                crit.IntervaloDeDatas = If(SubDom.DataInico.HasValue, SubDom.DataInico.Value & " - " & If(SubDom.DataFim.HasValue, CStr(SubDom.DataFim.Value), ""), "")

                                'Pesos por periodo
                                crit.Peso1 = Convert.ToDouble(SubDom.Pesos.FirstOrDefault(Function(x) x.Periodo = 1).Peso)
                                ' Profissional tem so 1 peso = 0
                                crit.Peso4 = 0
                                lCriterios.Add(crit)
                            Next
                        Next

                    End If

                Next
            Next

            ' All modules' criteria share this one list, so the row shows them in module order and
            ' then in year, domain and instrument order.
            criterioAvaliacao.Criterios = lCriterios
            result.Add(criterioAvaliacao)
        Next

        ' Rows come out in the order of the filtered discipline list.
        Return result
    End Function

End Class
