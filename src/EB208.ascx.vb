' Builds the data rows for an assessment-criteria report on one class (turma), with one entry per
' discipline. Each entry holds a flat list of domain and instrument criteria with their weights
' per period. GetDataSource first works out the organisation id and type and, for classes that use
' semesters, an ordered list of non-intercalary periods. These values then drive the criteria
' lookup and decide which weight columns are filled. Disciplines for which the lookup returns
' nothing are left out of the result.
Imports System.Web

Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms

Imports InovarMais.Core
Imports InovarMais.Core.Shared.AppItemIdentifier
Imports InovarDal.DataAcessFactorys
Imports InovarDal.IdentOrmModel
Imports InovarMais.Reporting.TelerikReportExtensions
Imports Configuration.Connection
Imports CurrentContext = InovarDal.IdentOrmModel.CurrentContext
Imports Telerik.Reporting
Imports InovarServices.ProfissionalServiceFactory
Imports InovarAlunos.Commons.EmbeddedReports
Imports InovarAlunos.Commons.CodigosSIGES
Imports InovarDal.Relatorios
Imports EnumerablesEnsinoProfissional.CodigosBNE
Imports InovarDal.DataAcess.DAO.Profissionalizante
Imports InovarDal.DataAcessFactorys.CursosTecnicosFactorys
Imports InovarServices.EnsinoBasico
Imports InovarServices.Profissional
Imports InovarDal.DataAcess.DataStruct
Imports Galmelio.WebSistema
Imports InovarDal.NH.DAO
Imports InovarDal.NH

Partial Public Class EB208

    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' The todasAsDisciplinas flag is negated before it reaches the discipline service, so False
    ''' asks for the restricted list. The result is an empty list when no discipline has criteria,
    ''' and its order follows the disciplines returned by the service.
    ''' </summary>
    Public Shared Function GetDataSource(idTurma As Integer, todasAsDisciplinas As Boolean, anoLetivo As Integer) As List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados)
        Dim ret As New List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados)

        Dim ser As New TurmaServiceNovoLayout
        Dim disciplinas = ser.DaListaDeDisciplinasNaTurma(idTurma, Not todasAsDisciplinas, True)
        ' org stays 0 when neither a semester configuration nor an annual organisation is found,
        ' and that 0 is still passed to the criteria lookup; tipoOrg defaults to Anual.
        Dim org = 0
        Dim tipoOrg As Relatorios.Alunos.Enums.Organizacao = Relatorios.Alunos.Enums.Organizacao.Anual
        Dim periodos As New List(Of Integer)


        Dim usaSemestres = InovarServices.Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurma)
        If usaSemestres Then
            ' The semester branch reads the class's stored semester-assessment configuration; if
            ' there is none, org, tipoOrg and periodos keep their defaults.
            Dim config = DirectCast(New InovarServices.DadosExtraTurmaService(), InovarServices.IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)
            If config IsNot Nothing Then
                org = config.IdOrganizacao
                Dim organ = OrganizacaoFactory.GetById(org)
                ' Organisation types other than Semestral and Trimestral keep the Anual default.
                If organ.Tipo = Organizacao.TipoOrganizacao.Semestral Then
                    tipoOrg = Relatorios.Alunos.Enums.Organizacao.Semestral
                End If
                If organ.Tipo = Organizacao.TipoOrganizacao.Trimestral Then
                    tipoOrg = Relatorios.Alunos.Enums.Organizacao.Trimestral
                End If
                ' Intercalary periods are dropped and the rest sorted by start date. Only
                ' periodos.Count is used further on, as the number of real assessment periods; the
                ' ids themselves are never read.
                For Each p In config.Periodos.Where(Function(x) Not x.Intercalar).OrderBy(Function(x) x.Inicio)
                    periodos.Add(p.Id)
                Next
            End If
        Else
            ' Without semesters, the organisation is looked up by school year with a type argument
            ' of 0, and periodos stays empty.
            Dim organAnual = OrganizacaoFactory.GetByAnoLetivoETipo(anoLetivo, 0)
            If organAnual IsNot Nothing Then
                org = organAnual.Id
            End If
        End If

        For Each item In disciplinas
            Dim valNovo As New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados
            valNovo.Disciplina = item.NomeExtenso
            valNovo.IsEnsinoBasico = True
            valNovo.Modulo = ""
            valNovo.Organizacao = tipoOrg
            Dim critrs As New List(Of Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio)
            ' The criteria are fetched for this class and discipline under the chosen
            ' organisation, in the basic-education context.
            Dim crit = InovarServices.Semestres.Criterios.Service.GetCriteriosDaTurmaDisciplina(idTurma, item.Pk_Disciplina, item.FK_TipoDisciplina, item.Fk_GrupoOpcaoDisciplinar, anoLetivo, org, 0, InovarMais.Core.Shared.AppItem.EnsinoBasico)
            If crit.Any Then
                If usaSemestres Then
                    ' Domains and their instruments are flattened into one Criterio row per
                    ' instrument, so a domain with three instruments yields three rows that repeat
                    ' the domain label.
                    For Each paEnsSemestre As InovarDal.IdentOrmModel.CriteriosSemestre.AnosCriteriosAvaliacaoSemestres In crit
                        If paEnsSemestre.Dominios.Any Then
                            For Each dom As InovarDal.IdentOrmModel.CriteriosSemestre.DominiosCriteriosAvaliacaoSemestres In paEnsSemestre.Dominios
                                For Each instru As InovarDal.IdentOrmModel.CriteriosSemestre.InstrumentosCriteriosSemestre In dom.Instrumentos
                                    Dim valNovoCrt As Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio
                                    valNovoCrt = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio
                                    ' The domain label carries its weight with two decimals in the
                                    ' current culture, e.g. domain "Oral" with weight 30 becomes
                                    ' "Oral (30.00%)" under a dot-decimal culture.
                                    valNovoCrt.Dominio = String.Format("{0} ({1}%)", dom.Dominio, Format(dom.Peso, "F2"))
                                    valNovoCrt.InstrumentoDeAvaliacao = instru.Instrumento
                                    ' A missing end date leaves the end of the range empty.
                                    valNovoCrt.IntervaloDeDatas = If(Not instru.DataInico.HasValue, "", instru.DataInico.Value & " - " & If(instru.DataFim.HasValue, CStr(instru.DataFim.Value), ""))

                                    Dim periodosdoP = instru.Pesos.Select(Function(x) x.Periodo).ToList()
                                    ' Weight column N is filled only when at least N periods are
                                    ' configured and the instrument has a weight for period N. For
                                    ' example, with two periods, Peso3 and Peso4 keep their
                                    ' defaults even if a period-3 weight exists. Values are
                                    ' converted to the domain's weight base and rounded to three
                                    ' decimals.
                                    If periodos.Any() AndAlso periodosdoP.Contains(1) Then valNovoCrt.Peso1 = Math.Round(dom.ConverteValorParaBasePesoDominio(instru.Pesos.FirstOrDefault(Function(x) x.Periodo = 1)), 3)
                                    If periodos.Count > 1 AndAlso periodosdoP.Contains(2) Then valNovoCrt.Peso2 = Math.Round(dom.ConverteValorParaBasePesoDominio(instru.Pesos.FirstOrDefault(Function(x) x.Periodo = 2)), 3)
                                    If periodos.Count > 2 AndAlso periodosdoP.Contains(3) Then valNovoCrt.Peso3 = Math.Round(dom.ConverteValorParaBasePesoDominio(instru.Pesos.FirstOrDefault(Function(x) x.Periodo = 3)), 3)
                                    If periodos.Count > 3 AndAlso periodosdoP.Contains(4) Then valNovoCrt.Peso4 = Math.Round(dom.ConverteValorParaBasePesoDominio(instru.Pesos.FirstOrDefault(Function(x) x.Periodo = 4)), 3)
                                    critrs.Add(valNovoCrt)
                                Next
                            Next
                        End If
                    Next

                Else
                    For Each paEnsSemestre As InovarDal.IdentOrmModel.CriteriosSemestre.AnosCriteriosAvaliacaoSemestres In crit
                        If paEnsSemestre.Dominios.Any Then
                            For Each dom As InovarDal.IdentOrmModel.CriteriosSemestre.DominiosCriteriosAvaliacaoSemestres In paEnsSemestre.Dominios
                                For Each instru As InovarDal.IdentOrmModel.CriteriosSemestre.InstrumentosCriteriosSemestre In dom.Instrumentos

                                    Dim valNovoCrt As Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio
                                    valNovoCrt = New Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio
                                    valNovoCrt.Dominio = String.Format("{0} ({1}%)", dom.Dominio, Format(dom.Peso, "F2"))
                                    valNovoCrt.InstrumentoDeAvaliacao = instru.Instrumento
                                    valNovoCrt.IntervaloDeDatas = If(Not instru.DataInico.HasValue, "", instru.DataInico.Value & " - " & If(instru.DataFim.HasValue, CStr(instru.DataFim.Value), ""))

                                    ' Without semesters, the first three weight columns are always
                                    ' set whatever the period count. FirstOrDefault yields Nothing
                                    ' when the instrument has no weight for that period, and that
                                    ' Nothing is what the conversion receives. Peso4 is forced to
                                    ' 0.
                                    valNovoCrt.Peso1 = Math.Round(dom.ConverteValorParaBasePesoDominio(instru.Pesos.FirstOrDefault(Function(x) x.Periodo = 1)), 3)
                                    valNovoCrt.Peso2 = Math.Round(dom.ConverteValorParaBasePesoDominio(instru.Pesos.FirstOrDefault(Function(x) x.Periodo = 2)), 3)
                                    valNovoCrt.Peso3 = Math.Round(dom.ConverteValorParaBasePesoDominio(instru.Pesos.FirstOrDefault(Function(x) x.Periodo = 3)), 3)
                                    valNovoCrt.Peso4 = 0

                                    critrs.Add(valNovoCrt)
                                Next
                            Next
                        End If
                    Next
                End If
                ' A discipline whose criteria have no domains is still added, with an empty
                ' Criterios list.
                valNovo.Criterios = critrs
                ret.Add(valNovo)
            End If
        Next

        Return ret
    End Function
End Class
