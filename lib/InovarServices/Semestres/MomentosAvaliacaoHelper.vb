Imports InovarMais.Core.Shared

Namespace InovarServices.Semestres

    Partial Public Class MomentosAvaliacaoHelper

        ''' <summary>True when the class uses semesters and has its organisation of the year, with moments.</summary>
        Public Shared Function VerificaConfiguracaoUsaSemestresByTurmaId(pkTurma As Integer, app As AppItem) As Boolean
            Return GetConfigSeUsaSemestres(pkTurma, app) IsNot Nothing
        End Function

        ''' <summary>The classes given whose active moment is the last main moment of their year.</summary>
        Public Shared Function GetIdsTurmasNo3Periodo(idsTurmas As IEnumerable(Of Integer)) As List(Of Integer)
            Dim res As New List(Of Integer)
            For Each idTurma In If(idsTurmas, New List(Of Integer)).Distinct()
                Dim cfg = GetConfig(idTurma, AppItem.EnsinoBasico)
                Dim ps = Principais(cfg.Periodos)
                Dim ativo = GetMomentoAtivo(cfg)
                If ps.Count > 0 AndAlso ativo IsNot Nothing AndAlso ativo.Id = ps.Last().Id Then res.Add(idTurma)
            Next
            Return res
        End Function

    End Class

End Namespace
