' Builds display names and end dates for assessment periods, choosing between a class's semester
' or trimester moments and the classic numbered periods. Most functions first ask
' Semestres.MomentosAvaliacaoHelper for a semester period or config for the class. When that
' returns Nothing, they fall back to formatting the classic period number with ToStringPeriodo, or
' to the session's class configuration. GetNomeMomento names intermediate moments by their
' position among the base period's intermediate moments.
Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports InovarDal.IdentOrmModel
Imports InovarDal.IdentOrmModel.Atas
Imports InovarDal.IdentOrmModel.Organizacao
Imports InovarDal.IdentOrmModel.Semestres
Imports InovarMais.Core.Shared
Imports InovarMais.Core.UI
Imports InovarServices
Imports InovarServices.GLOBAL_

Public Class SemestresReportsHelper

#Region "Declarations"

    ''' <summary>
    ''' GetPeriodoSemestreOuNormal fills only Nome and Fim, so Inicio stays at the default Date
    ''' value there.
    ''' </summary>
    Public Class Periodo
        Public Property Nome As String
        Public Property Inicio As Date
        Public Property Fim As Date
    End Class

#End Region

    Public Shared Function GetTipoOrganizacao(app As AppItem, idTurma As Integer) As Relatorios.Alunos.Enums.Organizacao
        ' Any organization other than semester or trimester, including unrecognized values, maps
        ' to Normal.
        Select Case Semestres.MomentosAvaliacaoHelper.GetTipoOrganizacao(app, idTurma)
            Case TipoOrganizacao.Semestre
                Return Relatorios.Alunos.Enums.Organizacao.Semestres
            Case TipoOrganizacao.Trimestre
                Return Relatorios.Alunos.Enums.Organizacao.Trimestral
        End Select
        Return Relatorios.Alunos.Enums.Organizacao.Normal
    End Function

    Friend Shared Function GetNomeMomento(idMomento As Integer) As String
        Dim momento = OrganizacaoFactory.GetPeriodoById(idMomento)
        ' An intermediate moment is named after its base period plus its 1-based position in the
        ' base's intermediate list. For example, the second entry under base "X" gives "X (2ª I)".
        If momento.Intercalar Then
            Dim momentoBase = OrganizacaoFactory.GetPeriodoById(momento.IdOrganizacaoPeriodoBase)
            Dim i As Integer = 1
            For Each p As OrganizacaoPeriodo In OrganizacaoFactory.GetPeriodosIntercalares(momentoBase.Id)
                If p.Id = momento.Id Then
                    Return momentoBase.Designacao & " (" & i & "ª I)"
                Else
                    i += 1
                End If
            Next
            ' The moment was not found among its base period's intermediate moments.
            Return ""
        Else
            Return momento.Designacao
        End If
    End Function

    Friend Shared Function GetNomePeriodoSemestreOuNormal(periodoSemestres As OrganizacaoPeriodo, periodoClassico As Integer) As String
        Return GetNomePeriodoSemestreOuNormal(periodoSemestres, periodoClassico, False)
    End Function

    Friend Shared Function GetNomePeriodoSemestreOuNormal(periodoSemestres As OrganizacaoPeriodo, periodoClassico As Integer, isIntercalar As Boolean) As String
        ' A semester period takes precedence over the classic number. Intermediate ones use the
        ' short extended designation. isIntercalar only affects the classic formatting.
        If periodoSemestres IsNot Nothing Then
            If periodoSemestres.Intercalar Then
                Return periodoSemestres.DesignacaoExtensaIntercalarCurta
            Else
                Return periodoSemestres.Designacao
            End If
        Else
            Return periodoClassico.ToStringPeriodo(isIntercalar)
        End If
    End Function

    Friend Shared Function GetPeriodoSemestreOuNormal(idTurma As Integer, periodoClassico As Integer, fimPeriodoNormal As Date) As Periodo
        Dim periodoSemestres = Semestres.MomentosAvaliacaoHelper.GetPeriodoFromClassicoSeUsaSemestres(idTurma, periodoClassico)
        ' Without a semester period, the name comes from the classic number and the end date is
        ' the caller's fimPeriodoNormal.
        If periodoSemestres IsNot Nothing Then
            Return New Periodo() With {
                .Nome = periodoSemestres.Designacao,
                .Fim = periodoSemestres.Fim
                }
        Else
            Return New Periodo() With {
                .Nome = periodoClassico.ToStringPeriodo(False),
                .Fim = fimPeriodoNormal
                }
        End If
    End Function

    Friend Shared Function GetNomePeriodoSemestreOuNormal(idTurma As Integer, periodoClassico As Integer) As String
        Return GetNomePeriodoSemestreOuNormal(Semestres.MomentosAvaliacaoHelper.GetPeriodoFromClassicoSeUsaSemestres(idTurma, periodoClassico), periodoClassico)
    End Function

    Friend Shared Function GetNomePeriodoOuMomentoAtas_NAO_USAR_COM_PROGRESSBARD(idTurma As Integer, data As Date, app As AppItem, idAta As Integer, tipo As TipoAta) As String
        ' Resolution order: the minute's own moment, then the semester period containing data,
        ' then the session configuration. If a config exists but neither lookup succeeds, control
        ' still falls through to the session branch below.
        Dim config = Semestres.MomentosAvaliacaoHelper.GetConfigSeUsaSemestres(idTurma, app)
        If config IsNot Nothing Then
            Dim momento = AtasMomentoService.GetMomento(app, idAta, tipo)
            If momento IsNot Nothing Then
                Return momento.Designacao
            Else
                Dim periodoSemestres = Semestres.MomentosAvaliacaoHelper.GetPeriodoFromData(config, data)
                If periodoSemestres IsNot Nothing Then
                    Return periodoSemestres.Designacao
                End If
            End If
        End If
        ' Professional classes (also the course council's minutes) read the professional class
        ' configuration; every other app uses the global one.
        If (app = AppItem.Profissional OrElse app = AppItem.Profissional_DC) Then
            Return SessionHelper.GetFromSession.ConfigTurmaProfissional.GetPeriodoParaAtas(idTurma, data).ToStringPeriodo(False)
        Else
            Return SessionHelper.GetFromSession.ConfigTurmaGlobal.GetPeriodoParaAtas(idTurma, data).ToStringPeriodo(False)
        End If
    End Function

End Class
