' Returns the start and end dates that apply to a class, or to the session's school year when no
' class id is given. With a class, a semester-based class uses its own start and end. Otherwise,
' the first period's start and the third period's end come from the session's per-class
' configuration, with the professional one when app equals 1 and the general one otherwise.
Imports InovarDestaques.SisoProfissional
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports InovarServices.Semestres

Public Class DatasAnoLetivoTurmasHelper

    Public Shared Function GetInicioFimAnoLetivoOuTurma(app As AppItem, idTurma As Integer, Optional comDatasMaisAlargadasAnoLetivo As Boolean = False) As Tuple(Of Date, Date)
        'caso não tenha idTurma, corresponde a manuais mas como encontra-se em sessao de 1 aluno, nao é necessario enviar pois sabe qual o aluno...
        'comparar datas com o intervalo do ano letivo
        If idTurma = Nothing Then

            Dim sessao = SessionHelper.GetFromSession()
            ' The wider-dates flag only matters in this branch; it is ignored when a class is
            ' given.
            If comDatasMaisAlargadasAnoLetivo Then
                Dim dados = InovarServices.GLOBAL_.AnoLetivoService.GetDatasAnoLectivoComDatasMaisAlargadas(sessao.AnoLectivo.Inteiro)
                Return Tuple.Create(dados.Inicio, dados.Termo)
            End If
            ' idTurma is 0 here.
            Dim dadosAnoLetivo = InovarServices.GLOBAL_.AnoLetivoService.GetDatasAnoLectivo(sessao.AnoLectivo.Inteiro, idTurma, app)
            Return Tuple.Create(dadosAnoLetivo.Inicio, dadosAnoLetivo.Termo)
        Else
            If MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurma, app) Then
                Return MomentosAvaliacaoHelper.GetInicioFimTurma(app, idTurma)
            End If
            Dim sessao = SessionHelper.GetFromSession()

            If app = 1 Then
                Return Tuple.Create(sessao.ConfigTurmaProfissional.Inicio1P(idTurma), sessao.ConfigTurmaProfissional.Fim3P(idTurma))
            Else
                Return Tuple.Create(sessao.ConfigTurmaGlobal.Inicio1P(idTurma), sessao.ConfigTurmaGlobal.Fim3P(idTurma))

            End If
        End If

    End Function
End Class
