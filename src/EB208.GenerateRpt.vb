' Builds the EB208 assessment-criteria report for a class, in a regular variant and a professional
' variant. Both variants create a Construtor with the school-year text, the report id and the
' class name. Each then resolves an organization id, either from the class's extra configuration
' when Is2021 is true or from the school year's Periodo-type organization. Finally each hands a
' list of Dados to SetToSubTabelaCriteriosAvaliacao with a column header. The organization id
' feeds the criteria lookup or the V2 check, so it must be resolved first. The professional
' variant returns Nothing instead of an empty report when no subject has criteria.
Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports Relatorios.Alunos
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports Relatorios.Alunos.EB208_CriteriosAvaliacao
Imports Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados
Imports InovarDal.IdentOrmModel.CriteriosSemestre
Imports InovarServices.Semestres.Criterios

Partial Public Class EB208
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Produces one Dados per subject of the class that has criteria. Each Dados holds one Criterio
    ''' row per instrument of every domain, across all semester or period blocks returned for that
    ''' subject.
    ''' </summary>
    Private Function GenerateRpt(dados As MyData) As Telerik.Reporting.Report

        'construtores do relatório
        Dim construtor = New EB208_CriteriosAvaliacao.Construtor
        With construtor
            .AnoLetivo = dados.AnoLetivoTexto
            .IDRelatorio = "EB208"
            .NomeTurma = dados.NomeTurma
        End With
        Dim report = New Relatorios.Alunos.EB208_CriteriosAvaliacao(construtor)

        Dim dados2 As New List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados)()
        Dim listaDeDisciplinasDaTurma As List(Of InovarServices.DALDTOs.DTODisciplina)

        'para turmas do 2ºciclo em diante só traz as disciplinas terminais, nas turmas do 1º cliclo traz todas as disciplinas
        listaDeDisciplinasDaTurma = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaDeDisciplinasNaTurma(dados.IdTurma, Not dados.TodasAsDisciplinas, True)
        ' organizacaoID stays 0 when no configuration or organization is found, and that 0 is
        ' still passed to the criteria lookup. organizacao keeps the enum's zero value unless the
        ' organization type is Semestre or Trimestre.
        Dim organizacaoID As Integer = 0
        Dim organizacao As Enums.Organizacao = Nothing
        ' Only the count of this list is used below. It sets how many of Peso1 to Peso4 may be
        ' filled for each instrument.
        Dim periodosID As New List(Of Integer)
        If InovarServices.NovosModulos.Is2021() Then
            Dim config As DataStructRegular.ConfigTurmaAvaliacaoSemestres
            config = InovarServices.DadosExtraTurmaService.Factory.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(dados.IdTurma)

            If config IsNot Nothing Then

                organizacaoID = config.IdOrganizacao
                Dim dataOrganizacao = OrganizacaoFactory.GetById(organizacaoID)


                If dataOrganizacao.Tipo = IdentOrmModel.Organizacao.TipoOrganizacao.Semestre Then
                    organizacao = Enums.Organizacao.Semestre
                End If
                If dataOrganizacao.Tipo = IdentOrmModel.Organizacao.TipoOrganizacao.Trimestre Then
                    organizacao = Enums.Organizacao.Trimestre
                End If
                ' Intercalar periods are left out of the count. For example, two semesters plus
                ' one intercalar period give a count of 2, so only Peso1 and Peso2 can be filled.
                For Each organizacaoPeriodo In (From x In config.Periodos Where x.Intercalar = False Order By x.Inicio).ToList()
                    periodosID.Add(organizacaoPeriodo.Id)
                Next

            End If
        Else
            ' Outside the 2021 modules, periodosID stays empty and organizacao keeps its default.
            ' The legacy branch below then fills Peso1 to Peso3 without looking at periods.
            Dim dataOrganizacao = OrganizacaoFactory.GetByAnoLetivoETipo(dados.AnoLetivo, IdentOrmModel.Organizacao.TipoOrganizacao.Periodo)
            If dataOrganizacao IsNot Nothing Then
                organizacaoID = dataOrganizacao.Id
            End If

        End If

        For Each disciplina As InovarServices.DALDTOs.DTODisciplina In listaDeDisciplinasDaTurma
            Dim d = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados()

            Dim criterios As List(Of Dados.Criterio)
            d.Disciplina = disciplina.NomeExtenso
            d.IsEnsinoBasico = True
            d.Modulo = ""
            d.Organizacao = organizacao
            criterios = New List(Of Dados.Criterio)
            Dim criteriosDaEscola As List(Of AnosCriteriosAvaliacaoSemestres) = InovarServices.Semestres.Criterios.Service.GetCriteriosDaTurmaDisciplina(dados.IdTurma, disciplina.Pk_Disciplina, disciplina.FK_TipoDisciplina, disciplina.Fk_GrupoOpcaoDisciplinar, dados.AnoLetivo, organizacaoID, aplicacao:=dados.Aplicacao)
            ' A subject with no criteria gets no Dados, because of the Continue For below, so it
            ' does not appear in the report at all.
            If (criteriosDaEscola.Any()) Then

                If InovarServices.NovosModulos.Is2021() Then
                    For Each semestre In criteriosDaEscola

                        If semestre.Dominios.Any() Then

                            For Each dominio In semestre.Dominios
                                For Each item In dominio.Instrumentos
                                    Dim criterio = New Dados.Criterio()

                                    ' The domain label carries its weight with two decimals, e.g.
                                    ' domain "Oral" with weight 25 becomes "Oral (25.00%)". The
                                    ' decimal separator follows the current culture.
                                    criterio.Dominio = String.Concat(dominio.Dominio, " (", Format(dominio.Peso, "F2"), "%)")
                                    criterio.InstrumentoDeAvaliacao = item.Instrumento
                                    ' Stays empty when there is no start date. A missing end date
                                    ' leaves the end of the range empty.
                                    criterio.IntervaloDeDatas = If(Not item.DataInico.HasValue, "", item.DataInico.Value & " - " & If(item.DataFim.HasValue, CStr(item.DataFim.Value), ""))
                                    ' These are the period numbers (1 to 4) for which the
                                    ' instrument has a weight. They are matched by value, not
                                    ' against the ids held in periodosID.
                                    Dim periodosDoInstrumento = item.Pesos.Select(Function(x) x.Periodo).ToList()

                                    ' A weight column is filled only when the class has at least
                                    ' that many regular periods and the instrument has a weight
                                    ' for that period number. For example, with three trimesters
                                    ' and weights for periods 1 and 3, only Peso1 and Peso3 are
                                    ' set, and Peso2 and Peso4 keep their defaults.
                                    If periodosID.Any AndAlso periodosDoInstrumento.Contains(1) Then
                                        criterio.Peso1 = Convert.ToDouble(item.Pesos.FirstOrDefault(Function(x) x.Periodo = 1).Peso)
                                    End If

                                    If periodosID.Count > 1 AndAlso periodosDoInstrumento.Contains(2) Then
                                        criterio.Peso2 = Convert.ToDouble(item.Pesos.FirstOrDefault(Function(x) x.Periodo = 2).Peso)
                                    End If

                                    If periodosID.Count > 2 AndAlso periodosDoInstrumento.Contains(3) Then
                                        criterio.Peso3 = Convert.ToDouble(item.Pesos.FirstOrDefault(Function(x) x.Periodo = 3).Peso)
                                    End If

                                    If periodosID.Count > 3 AndAlso periodosDoInstrumento.Contains(4) Then
                                        criterio.Peso4 = Convert.ToDouble(item.Pesos.FirstOrDefault(Function(x) x.Periodo = 4).Peso)
                                    End If
                                    criterios.Add(criterio)

                                Next
                            Next
                        End If


                    Next
                Else
                    For Each semestre In criteriosDaEscola

                        If semestre.Dominios.Any() Then

                            For Each dominio In semestre.Dominios
                                For Each item In dominio.Instrumentos
                                    Dim criterio = New Dados.Criterio()

                                    criterio.Dominio = String.Concat(dominio.Dominio, " (", Format(dominio.Peso, "F2"), "%)")
                                    criterio.InstrumentoDeAvaliacao = item.Instrumento
                                    criterio.IntervaloDeDatas = If(Not item.DataInico.HasValue, "", item.DataInico.Value & " - " & If(item.DataFim.HasValue, CStr(item.DataFim.Value), ""))

                                    ' The legacy layout always reads three period weights and sets
                                    ' the fourth column to zero.
                                    criterio.Peso1 = Convert.ToDouble(item.Pesos.FirstOrDefault(Function(x) x.Periodo = 1).Peso)
                                    criterio.Peso2 = Convert.ToDouble(item.Pesos.FirstOrDefault(Function(x) x.Periodo = 2).Peso)
                                    criterio.Peso3 = Convert.ToDouble(item.Pesos.FirstOrDefault(Function(x) x.Periodo = 3).Peso)
                                    criterio.Peso4 = 0.0

                                    criterios.Add(criterio)
                                Next
                            Next
                        End If


                    Next
                End If
                ' The list gathers rows from every semester block of this subject, in the order
                ' the lookup returned them.
                d.Criterios = criterios
                dados2.Add(d)
            Else
                Continue For
            End If
        Next

        ' The regular layout labels the sub-table column by assessment instrument.
        report.SetToSubTabelaCriteriosAvaliacao(dados2, "Instrumento de avaliação")

        Return report
    End Function

    ''' <summary>
    ''' Esta função gera o relatório profissional
    ''' </summary>
    ''' <param name="dados">Classe com os dados para preencher o relatório</param>
    ''' <remarks>Está separada por causa das subfunções</remarks>
    Private Function GenerateRptProfissional(dados As MyData) As Telerik.Reporting.Report


        'construtores do relatório
        Dim construtor = New EB208_CriteriosAvaliacao.Construtor
        With construtor
            .AnoLetivo = dados.AnoLetivoTexto
            .IDRelatorio = "EB208"
            .NomeTurma = dados.NomeTurma
        End With
        Dim report = New Relatorios.Alunos.EB208_CriteriosAvaliacao(construtor)

        ' The organization id is resolved the same way as in the regular report. Here it is only
        ' used for the V2 configuration check that follows.
        Dim organizacaoID As Integer = 0
        If InovarServices.NovosModulos.Is2021() Then
            Dim config As DataStructRegular.ConfigTurmaAvaliacaoSemestres
            config = InovarServices.DadosExtraTurmaService.Factory.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(dados.IdTurma)
            If config IsNot Nothing Then
                organizacaoID = config.IdOrganizacao
                Dim dataOrganizacao = OrganizacaoFactory.GetById(organizacaoID)


                If dataOrganizacao.Tipo = IdentOrmModel.Organizacao.TipoOrganizacao.Semestre Then

                End If
                If dataOrganizacao.Tipo = IdentOrmModel.Organizacao.TipoOrganizacao.Trimestre Then

                End If
            End If
        Else
            Dim dataOrganizacao = OrganizacaoFactory.GetByAnoLetivoETipo(dados.AnoLetivo, IdentOrmModel.Organizacao.TipoOrganizacao.Periodo)
            If dataOrganizacao IsNot Nothing Then
                organizacaoID = dataOrganizacao.Id
            End If
        End If

        ' The V2 check picks both the data source and the column header. V2 data is labelled by
        ' subdomain/competence, and the older configuration by instrument.
        If InovarServices.CriteriosV2.Service.TemCriteriosConfigurados(dados.IdTurma, organizacaoID, dados.Aplicacao) Then
            'se usar a configuração v2 vai executar outro método de datasource

            Dim dataSource As List(Of Dados) = GetDataSourceProfissionalV2(dados.IdTurma, dados.AnoLetivo, False, True)

            ' A report is returned only if at least one subject has at least one criterion.
            ' Otherwise the caller receives Nothing rather than an empty table.
            If dataSource.Any() AndAlso dataSource.Any(Function(x) x.Criterios.Any()) Then
                'se tiver dados muda o nome da coluna
                report.SetToSubTabelaCriteriosAvaliacao(dataSource, "Subdomínio/Competência")
            Else
                'não tem criterios configurados para esta turma / ano / periiodo 
                Return Nothing
            End If

        Else
            'quando ainda não tiver configurado assume os dados com a configuração antiga

            Dim dataSource As List(Of Dados) = GetDataSourceProfissional(dados.IdTurma, dados.AnoLetivo)


            ' The same rule holds for the older configuration: with no criterion in any subject,
            ' the method returns Nothing.
            If dataSource.Any() AndAlso dataSource.Any(Function(x) x.Criterios.Any()) Then
                report.SetToSubTabelaCriteriosAvaliacao(dataSource, "Instrumento de avaliação")
            Else
                'não tem criterios configurados para esta turma / ano / periiodo 
                Return Nothing
            End If
        End If


        ' Execution reaches this point only after one of the branches has filled the sub-table.
        Return report

    End Function

End Class
