' Lets the user pick one of the current student's courses before printing, or choose the "all
' courses" entry. On load, the control subscribes to the options message and then fills the combo
' from the session's report. OpcionalMethod must run before Load for its level filter to take
' effect. React, BadDataOn and Print share _doValidations and _temCursos. While validation is off,
' Print sends course 0 instead of the combo's value.
Imports InovarMais.Core.Extensions
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Bus

Partial Public Class PreImpressao_CursosAluno
    Inherits InovarMais.Core.Web.UserControlBase
    Implements ImPrePrintable
    Implements IHandle(Of PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas)

    Dim _fkNiveis As List(Of Integer)

    ''' <summary>
    ''' Collects the keys of every requested teaching level. Numeric items that are not defined
    ''' NivelEnsino values are skipped.
    ''' </summary>
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        Dim _service = New UtilService
        _fkNiveis = New List(Of Integer)
        For Each item In param
            If Not IsNothing(param) AndAlso param.Any() AndAlso IsNumeric(item) Then
                Dim niveis As NivelEnsino = CInteger(item, 0)
                If [Enum].IsDefined(GetType(NivelEnsino), niveis) Then
                    _fkNiveis.AddRange(_service.GetPKsNiveisEnsino(niveis))
                End If
            End If
        Next
        ' Levels may share keys, so duplicate keys collapse here.
        _fkNiveis = _fkNiveis.Distinct().ToList()
    End Sub

    Public ReadOnly Property Identity() As String
        Get
            Return MyBase.SessionId
        End Get
    End Property

    Private Sub PreencheCursosAluno()
        Dim ws As New MatriculaService

        Dim toReturn As New Dictionary(Of Integer, String)
        With SessionHelper.GetFromSession
            If (.Report.FK_Matricula <> 0 AndAlso .Report.Matriculas.Count = 1) Then
                Dim alunoCurso As MatriculaService.MatriculaAlunoCurso = ws.GetAlunoCurso(.Report.FK_Matricula)
                Dim cursos As IEnumerable(Of MatriculaService.MatriculaAlunoCursoTurma) = ws.GetCursosDoAluno(alunoCurso.fkAluno)

                ' A Nothing or empty level list means no level filter, for example when
                ' OpcionalMethod never ran.
                If (Not IsNothing(_fkNiveis) AndAlso _fkNiveis.Any()) Then
                    cursos = cursos.Where(Function(x) _fkNiveis.Contains(x.fkNivelEnsino))
                End If

                ' Looks up each distinct situation once, so the loop below can index it by
                ' fkSituacao.
                Dim situacoes = UtilService.HashSituacao(cursos.Select(Function(x) x.fkSituacao).Distinct())

                ' Key 0 is the "all courses" entry, the same value Print sends when validation is
                ' off.
                toReturn(0) = "<Todos os cursos>"

                For Each curso In cursos
                    Dim sufixo = ""
                    ' A course with any situation other than 1 or 6 gets a suffix, e.g. situation
                    ' 3 yields "Name (abbr: dd/mm/yyyy)".
                    If (Not {1, 6}.Contains(curso.fkSituacao)) Then
                        sufixo = String.Format(" ({0}: {1})", situacoes(curso.fkSituacao).Abreviatura, curso.DataSituacao.To_ddmmyyyy_ZeroPadded(""))
                    End If
                    ' Entries are keyed by course, so a repeated fkCurso keeps only the last
                    ' enrolment's text.
                    toReturn(curso.fkCurso) = curso.NomeCurso + sufixo
                Next

                FillCombo(Me.cmbCursos, toReturn.ToDataTable, "Value", "Key")
                Me.cmbCursos.TrySetAutoDropDownWidth()

                ' The enrolment's course may be missing from the list, for example when the level
                ' filter removed it; if the selection ends up Nothing, it falls back to the
                ' all-courses entry.
                Me.cmbCursos.SelectedValue = alunoCurso.fkCurso
                If IsNothing(Me.cmbCursos.SelectedValue) Then
                    Me.cmbCursos.SelectedValue = 0
                End If
                Me.cmbCursos.Enabled = True
                _doValidations = True
                _temCursos = True
            Else
                Me.cmbCursos.DataSource = Nothing
                Me.cmbCursos.Enabled = False
                _doValidations = False
                _temCursos = False
            End If
        End With
    End Sub

    Private Sub PreImpressao_Cursos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Bus.Register(Of PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas)(Me)
        PreencheCursosAluno()
    End Sub

    Private _doValidations As Boolean = True
    Private _temCursos As Boolean = False
    ''' <summary>
    ''' The combo is enabled and validated only when the message's Todas flag is set and courses
    ''' were loaded.
    ''' </summary>
    Public Sub React(message As PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas) Implements IHandle(Of PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas).React
        Me.cmbCursos.Enabled = message.Todas AndAlso _temCursos
        _doValidations = message.Todas AndAlso _temCursos
    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim somethingsWrong As New List(Of String)

        If (_doValidations) Then
            Dim selectedValue As Integer
            If IsNothing(Me.cmbCursos.SelectedValue) OrElse Not Integer.TryParse(Me.cmbCursos.SelectedValue.ToString, selectedValue) Then
                somethingsWrong.Add("Tem que selecionar um curso.")
            End If
        End If

        Return somethingsWrong
    End Function
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        ' This relies on BadDataOn having confirmed that the selected value parses as an integer.
        If (_doValidations) Then
            opcoes.PK_Curso = CInteger(Me.cmbCursos.SelectedValue.ToString, 0)
        Else
            opcoes.PK_Curso = 0
        End If
    End Sub

End Class
