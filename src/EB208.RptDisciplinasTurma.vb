' Builds the EB208 evaluation-criteria report for one class and adds it as a page through AddPage.
' It first works out the period organization, either from the class's own evaluation config or
' from the school year's semester organization. Then it takes one of two paths. When
' _temCriteriosV2 is set, it collects discipline data from GetDataSourceV2 or
' GetDataSourceProfissionalV2 and keeps only entries that have criteria. Otherwise it loads the
' class's semester criteria, picks the entry for the requested discipline or module, and turns
' each instrument into a row through GetCriterio. The second path also sets the shared fields
' _isCEF, _anoTurma and _nomeCurso, and the page header is built from them.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports InovarServices.DTO

Imports InovarMais.Reporting
Imports InovarServices
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Data
Imports InovarMais.Core.Data.Entities
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_.Traducao.ObjetoDominio.Enums
Imports InovarServices.GLOBAL_.Profissional
Imports InovarServices.Semestres.Criterios
Imports InovarServices.Semestres
Imports InovarMais.Core.Properties

Partial Public Class EB208
    Inherits ButtonTelerik
    Implements IAmReportButton


#Region "Disciplinas da turma"

    ''' <summary>
    ''' param arrives as Object and must hold a MyData, because CType throws InvalidCastException
    ''' for any other type.
    ''' </summary>
    Private Sub GenerateRptDisciplinasTurma(param As Object)

        Dim dados = CType(param, MyData)

        ' isEb is read only on the non-V2 path, where it fills Dados.IsEnsinoBasico.
        Dim isEb = (dados.Aplicacao = AppItem.EnsinoBasico)

        'Lista de disciplinas da turma
        Dim disciplinas = New List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados)

        ' These defaults (id 0, organization Nenhum) remain whenever no configuration or matching
        ' organization is found.
        Dim idOrganizacao = 0
        Dim organizacao = Relatorios.Alunos.Enums.Organizacao.Nenhum
        'apenas para os casos de apurar a Organização
        If (Vars.SingularCases.EscolaUsaSemestres(dados.AnoLetivo)) Then

            ' The class's own semester evaluation config can be Nothing, and then both
            ' organization values keep their defaults.
            Dim dadosTurmaCfgAvaliacao = DadosExtraTurmaFactory.GetService(dados.Aplicacao).
                                    [Get](Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(dados.IdTurma)

            If dadosTurmaCfgAvaliacao IsNot Nothing Then
                idOrganizacao = dadosTurmaCfgAvaliacao.IdOrganizacao

                Dim organizacaoModel = DataAcessFactorys.OrganizacaoFactory.
                                       GetById(idOrganizacao)
                ' Only the Quadrimestre and Trimestre types change organizacao. Any other type
                ' leaves Nenhum, while idOrganizacao still holds the configured id.
                If (organizacaoModel.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Quadrimestre) Then

                    organizacao = Relatorios.Alunos.Enums.Organizacao.Quadrimestre

                End If

                If (organizacaoModel.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Trimestre) Then

                    organizacao = Relatorios.Alunos.Enums.Organizacao.Trimestre
                End If
            End If

        Else
            'rever, estamos a cair no modelo que existia antigamente.
            Dim idOrg = DataAcessFactorys.OrganizacaoFactory.
                 GetIdByAnoLetivoETipo(dados.AnoLetivo, InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Semestre)
            ' Only a positive id is taken, so a missing semester organization leaves 0. On this
            ' branch organizacao always stays Nenhum.
            If (idOrg > 0) Then

                idOrganizacao = idOrg
            End If
        End If


        ' idOrganizacao and organizacao are used only on the Else path; the V2 data sources do not
        ' receive them.
        If (_temCriteriosV2) Then

            ' Professional courses filter by module, while other courses also pass the
            ' all-disciplines flag, the discipline type and the active period.
            If (_isProfissional) Then
                disciplinas.AddRange(GetDataSourceProfissionalV2(dados.IdTurma,
                                                                 dados.AnoLetivo,
                                                                 True,
                                                                 dados.TodasDisciplinasModulos,
                                                                 dados.IdDisciplina,
                                                                 dados.IdModulo))

            Else
                disciplinas.AddRange(GetDataSourceV2(dados.IdTurma,
                                                     dados.TodasAsDisciplinas,
                                                     dados.AnoLetivo,
                                                     True,
                                                     dados.TodasDisciplinasModulos,
                                                     dados.IdDisciplina,
                                                     dados.IdTipoDisciplina,
                                                     dados.IdModulo,
                                                     dados.AnoLetivoPeriodoAtivo))
            End If


            'Eliminamos as disciplinas que não possuem critérios
            Dim newDisc = New List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados)

            ' An entry counts only if Criterios is non-null and non-empty, so disciplines without
            ' criteria print nothing.
            For Each item In disciplinas

                If (item.Criterios IsNot Nothing) Then
                    If (item.Criterios.Any()) Then

                        newDisc.Add(item)

                    End If
                End If

            Next

            ' With no discipline left, the method returns before building a report, and no page is
            ' added.
            If (newDisc.Count = 0) Then
                Return
            End If

            Dim strAno As String

            ' The header year gets the class year appended when one is known. For example, year
            ' text "A" and _anoTurma "9º" give "A - 9º".
            If (String.IsNullOrWhiteSpace(_anoTurma)) Then
                strAno = dados.AnoLetivoTexto

            Else
                strAno = String.Format("{0} - {1}", dados.AnoLetivoTexto, _anoTurma)

            End If

            Dim cx = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Construtor() With {
                .AnoLetivo = strAno,
                .IDRelatorio = "EB208",
                .NomeTurma = dados.NomeTurma,
                .Curso = _nomeCurso
            }

            Dim rpt = New Relatorios.Alunos.EB208_CriteriosAvaliacao(cx)

            'Invocar a instanciação de sub-relatórios
            rpt.SetToSubTabelaCriteriosAvaliacao(newDisc, "Subdomínio/Competência")

            AddPage(rpt, _tipo, False)

        Else


            ' Loads every criteria entry of the class for the year, scoped by the organization id
            ' resolved above, which may be 0.
            Dim baseDados = InovarServices.Semestres.Criterios.Service.GetByTurma(dados.IdTurma,
                                                                                  dados.AnoLetivo,
                                                                                  idOrganizacao,
                                                                                  dados.Aplicacao)

            Dim criterio As CriteriosSemestre.AnosCriteriosAvaliacaoSemestres
            ' Professional courses match on module id and others on discipline id. Only the first
            ' match is used, so this path prints at most one discipline.
            If (_isProfissional) Then

                criterio = baseDados.
                           FirstOrDefault(Function(p) p.DisciplinaModulo.IdModulo = dados.IdModulo
                                                      )
            Else

                criterio = baseDados.
                           FirstOrDefault(Function(p) p.IDDisciplinaAno = dados.IdDisciplina
                                                      )

            End If

            ' With no matching criteria entry, no page is produced.
            If (criterio IsNot Nothing) Then

                'neste caso pode ser um só
                Dim serv = New CurriculosServiceNovoLayout()
                Dim nomeDisciplina = criterio.Disciplina
                Dim strAnoDisciplina = criterio.Ano

                Dim curso = serv.DaCursoOficialDoCurso(criterio.IDCurriculo)

                Dim nomeCurso As String

                If (Not _isProfissional) Then
                    If (curso.Secundario) Then
                        nomeCurso = "- " & curso.Nome

                    End If
                Else
                    nomeCurso = "- " & curso.Nome
                End If

                Dim serviceTurma = New TurmaServiceNovoLayout()

                ' VerificaNivel returns a lookup keyed by NivelEnsino. Its Cef entry decides the
                ' CEF handling both here and in GetCriterio.
                Dim nivelTodos = serviceTurma.VerificaNivel(curso.FK_NivelEnsino)

                Dim isCEF = nivelTodos(NivelEnsino.Cef)
                _isCEF = isCEF
                ' For CEF courses, the header shows the level abbreviation instead of the
                ' discipline's year. _anoTurma is set before the header is built further down, so
                ' that header uses this value.
                _anoTurma = If(isCEF, curso.AbreviaturaNivelEnsino, strAnoDisciplina)
                _nomeCurso = curso.Nome

                Dim ce = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados() With {
                    .Disciplina = nomeDisciplina,
                    .IsEnsinoBasico = isEb,
                    .Modulo = If(_isProfissional, ProfissionalModulosService.DaNomeDoModulo(dados.IdModulo), ""),
                    .Organizacao = organizacao
                }

                ' This query only serves as a gate: at least one domain must have an instrument.
                ' The loop below still visits every domain, but domains without instruments add no
                ' rows.
                Dim criterios = (From domAux In criterio.Dominios
                                 Where domAux.Instrumentos.Any()
                                 Select domAux)


                If (criterios.Any()) Then

                    Dim dic = New List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio)

                    ' Produces one Criterio per instrument, in domain order and then instrument
                    ' order within each domain.
                    criterio.Dominios.ForEach(
                        Sub(dom)

                            'Nome inicial do dominio
                            Dim item = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio()


                            Dim dummy As KeyValuePair(Of String, String())
                            For Each instrumento In dom.Instrumentos

                                '04 maio 2018 - este código abaixo deixa de ser válido, para Rascunhos e a sua tradução.
                                Dim itemCheck = dom.GetValueByCulture(dummy)

                                item = GetCriterio(instrumento, dom, isCEF)


                                dic.Add(item)
                            Next

                        End Sub)


                    ' disciplinas is still empty on this path, so the report receives exactly this
                    ' one discipline.
                    ce.Criterios = dic
                    disciplinas.Add(ce)

                    Dim strAno As String

                    If (String.IsNullOrWhiteSpace(_anoTurma)) Then
                        strAno = dados.AnoLetivoTexto

                    Else
                        strAno = String.Format("{0} - {1}", dados.AnoLetivoTexto, _anoTurma)

                    End If

                    Dim cx = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Construtor() With {
                        .AnoLetivo = strAno,
                        .IDRelatorio = "EB208",
                        .NomeTurma = dados.NomeTurma,
                        .Curso = _nomeCurso
                    }

                    Dim rpt = New Relatorios.Alunos.EB208_CriteriosAvaliacao(cx)

                    'Invocar a instanciação de sub-relatórios
                    rpt.SetToSubTabelaCriteriosAvaliacao(disciplinas, "Instrumento de avaliação")

                    AddPage(rpt, _tipo, False)

                End If

            End If

        End If


    End Sub

#End Region


    ''' <summary>
    ''' Builds one report row for an instrument within its domain: a date-range text, up to four
    ''' per-period weights converted to the domain's weight base, and a domain label that carries
    ''' the domain weight.
    ''' </summary>
    Private Function GetCriterio(instrumento As CriteriosSemestre.InstrumentosCriteriosSemestre,
                                 dom As CriteriosSemestre.DominiosCriteriosAvaliacaoSemestres,
                                 isCEF As Boolean) As Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio
        Dim strData As String = ""

        ' With both dates present, the text is "start - end", using default string conversion, and
        ' the jump skips the single-date branch.
        If (instrumento.DataInico.HasValue) Then
            If (instrumento.DataFim.HasValue) Then
                strData = instrumento.DataInico.Value & " - " & instrumento.DataFim.Value

                GoTo Valores
            End If
        End If

        ' With only one date, that date alone is shown. With neither date, the text stays empty.
        If (instrumento.DataInico.HasValue) Then
            strData = instrumento.DataInico.Value.ToString()

        ElseIf (instrumento.DataFim.HasValue) Then
            strData = instrumento.DataFim.Value.ToString()

        End If
Valores:
        ' A period without a weight keeps 0.
        Dim peso1 As Double = 0
        Dim peso2 As Double = 0
        Dim peso3 As Double = 0
        Dim peso4 As Double = 0

        ' Weights are looked up by Periodo values 1 to 4, and only the first weight for each
        ' period is used. Each value goes through the domain's ConverteValorParaBasePesoDominio
        ' before conversion to Double.
        Dim val = instrumento.Pesos.FirstOrDefault(Function(peso) peso.Periodo = 1)

        If (val IsNot Nothing) Then
            peso1 = Convert.ToDouble(dom.ConverteValorParaBasePesoDominio(val))

        End If

        val = instrumento.Pesos.FirstOrDefault(Function(peso) peso.Periodo = 2)

        If (val IsNot Nothing) Then
            ' For CEF courses only the period-1 weight is kept, and periods 2 to 4 stay 0 even
            ' when weights exist.
            If Not isCEF Then
                peso2 = Convert.ToDouble(dom.ConverteValorParaBasePesoDominio(val))
            End If

        End If

        val = instrumento.Pesos.FirstOrDefault(Function(peso) peso.Periodo = 3)

        If (val IsNot Nothing) Then
            If Not isCEF Then
                peso3 = Convert.ToDouble(dom.ConverteValorParaBasePesoDominio(val))
            End If
        End If

        val = instrumento.Pesos.FirstOrDefault(Function(peso) peso.Periodo = 4)

        If (val IsNot Nothing) Then
            If Not isCEF Then
                peso4 = Convert.ToDouble(dom.ConverteValorParaBasePesoDominio(val))
            End If
        End If

        ' The domain label appends its weight with two decimals in the current culture. For
        ' example, Peso 40 gives "(40.00%)" or "(40,00%)" depending on the decimal separator.
        Dim item = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio() With {
                                       .Dominio = dom.Dominio & " (" & Format(dom.Peso, "F2") & "%)",
                                       .InstrumentoDeAvaliacao = instrumento.Instrumento,
                                       .IntervaloDeDatas = strData,
                                       .Peso1 = peso1,
                                       .Peso2 = peso2,
                                       .Peso3 = peso3,
                                       .Peso4 = peso4}
        Return item
    End Function

End Class
