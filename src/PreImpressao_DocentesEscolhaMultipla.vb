' Builds a checklist of teachers and hands the checked ones to the print options. On load the list
' is filled with the report class's teachers unless it is already filled. It is then either locked
' to the current user's own teacher id or preselected with the report's teacher. OpcionalMethod
' can fill it with every teacher of the school year and bypass the lock, so it has effect only
' when called before Load. BadDataOn requires a checked entry, and Print turns the checked rows
' into an id-to-name dictionary.
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Collections

Public Class PreImpressao_DocentesEscolhaMultipla
    Implements ImPrePrintable

    Enum TipoCarregamento
        Todos
        Turma
    End Enum

    ''' <summary>
    ''' Preferências de comportamento através das quias os docentes conseguem escolher
    ''' qualquer docente ou apenas alguns.
    ''' </summary>
    Private _forcaSelecionarQualquerDocente As Boolean = False

    ''' <summary>
    ''' Seta por defeito se serão mostrados todos os professores (Falso) ou apenas
    ''' os professores activos através do terminus (Verdadeiro).
    ''' </summary>
    Private _apenasDocentesAtivosNaTurma As Boolean = False

    Private Sub PreImpressao_Docentes_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim sh = SessionHelper.GetFromSession()

        If ListaDocentes.Items.Count = 0 Then
            Dim tb = GetDTStructure()
            AddRows(tb, GetDocentesDaTurma(sh.Report.FK_Turma))
            SetDataSource(tb)
        End If

        InovarMais.Core.Web.Style.Styler.ForceApply(ListaDocentes)

        ' Unless the lock is bypassed through OpcionalMethod, a user for whom Pode is false on the
        ' Administrador, Direcao and Tesoureiro profiles is restricted to themselves.
        If Not _forcaSelecionarQualquerDocente AndAlso Not sh.User.Pode(InovarServices.AcessoMenusAlunos.Perfis.Administrador, InovarServices.AcessoMenusAlunos.Perfis.Direcao, InovarServices.AcessoMenusAlunos.Perfis.Tesoureiro) Then
            ' A "DIRETOR DE CICLO" user escapes the lock only when ColegioRalvoVan or
            ' ColegioDrarafen is true.
            If Not sh.User.Tipos.Contains("DIRETOR DE CICLO") OrElse (Not Vars.SingularCases.ColegioRalvoVan() AndAlso Not Vars.SingularCases.ColegioDrarafen()) Then
                ' Checks only the user's own teacher id; the Exit Sub below skips the
                ' report-teacher preselection, so this locked choice stays.
                SetChecks(New Integer() {sh.User.IDProfessor})
                ListaDocentes.Enabled = False
                chkTodos.Visible = False
                Exit Sub
            End If
        End If

        ' Preselects the report's teacher and unchecks every other entry; a zero or negative id
        ' leaves the list as it is.
        If sh.Report.FK_Professor > 0 Then
            SetChecks(New Integer() {sh.Report.FK_Professor})
        End If


    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

        ' A null or empty array changes nothing.
        If param Is Nothing OrElse param.Length < 1 Then Exit Sub

        ' The first argument counts only when its runtime type is exactly TipoCarregamento; Turma
        ' is accepted but does nothing here.
        If param(0).GetType Is GetType(TipoCarregamento) Then
            If CInt(param(0)) = TipoCarregamento.Todos Then
                Dim sh = SessionHelper.GetFromSession()
                Dim tb = GetDTStructure()
                Dim docentes = GetDocentes(sh.AnoLectivo.Inteiro)
                ' Drops any entry with key 0 before the rows are built.
                docentes.Remove(0)
                AddRows(tb, docentes)
                SetDataSource(tb)
            End If

        End If

        ' Only with exactly two arguments is the second one, read with CBool, used to set whether
        ' the user lock in Load is bypassed.
        If param.Length = 2 Then
            _forcaSelecionarQualquerDocente = CBool(param(1))
        End If
    End Sub

    Private Function GetDTStructure() As DataTable
        Dim tb As New DataTable
        tb.SetStructure()
        Return tb
    End Function

    Private Sub AddRows(ByRef dt As DataTable, ByVal dic As Dictionary(Of Integer, String))
        ' Rows are added in name order; an empty dictionary leaves the table empty.
        For Each item In dic.OrderBy(Function(x) x.Value)
            AddRow(dt, item.Key, item.Value)
        Next
    End Sub

    Private Sub AddRow(ByRef dt As DataTable, ByVal key As Integer, ByVal value As String)
        ' Values go in as key then name, matching the Key and Value members bound in
        ' SetDataSource; AcceptChanges marks each row as unchanged.
        dt.Rows.Add(key, value)
        dt.AcceptChanges()
    End Sub

    Private Sub SetDataSource(ByVal dt As DataTable)
        ListaDocentes.DataSource = dt.Sort("Value", True)
        ListaDocentes.ValueMember = "Key"
        ListaDocentes.DisplayMember = "Value"
    End Sub

    ''' <summary>
    ''' Merges teachers from the basic-education service, then the professional service when that
    ''' subsystem exists, then EFA summaries; a key already present keeps its first name, so earlier
    ''' sources win.
    ''' </summary>
    Private Function GetDocentes(ByVal anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim service = New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout
        Dim resultado = service.DaListaProfessores(anoLectivo, 1, Me._apenasDocentesAtivosNaTurma, False)

        If InovarServices.SubSistema.TemProfissional(False) Then
            Dim pservice = New InovarServices.GLOBAL_.Profissional.ProfissionalProfessoresService
            Dim pr = pservice.getListaProfessores(anoLectivo, 1, Me._apenasDocentesAtivosNaTurma)
            For Each pk In pr.Keys
                If Not resultado.ContainsKey(pk) Then resultado.Add(pk, pr(pk))
            Next
        End If

        If InovarServices.SubSistema.TemEfa Then
            ' Only teachers with a positive id and a summary tied to an EFA class are taken; an id
            ' missing from the name lookup gets an empty name.
            Dim q = InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.Profissional, "SELECT DISTINCT S.IdProfessor FROM EFA_Sumario S INNER JOIN EFA_Turma T ON S.IdTurma = T.Id WHERE S.IdProfessor > 0", InovarMais.Core.SQL.EmptyParam)
            Dim nomes = InovarServices.EnsinoBasico.UtilService.HashNomesProfessores(q.Distinct("IdProfessor"), True)
            For Each r As DataRow In q.Rows
                Dim pk = r.Try("IdProfessor", 0)
                If pk > 0 AndAlso Not resultado.ContainsKey(pk) Then resultado.Add(pk, nomes.Try(pk, ""))
            Next
        End If

        Return resultado
    End Function

    Private Function GetDocentesDaTurma(ByVal pkTurma As Integer) As Dictionary(Of Integer, String)
        Dim result = New Dictionary(Of Integer, String)
        Dim service = New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout()
        Dim dados = service.DaListaProfessoresTurma(pkTurma)
        ' Indexer assignment means a teacher listed twice keeps the last name seen.
        For Each item In dados
            result(item.FK_Professor) = item.Professor
        Next
        Return result
    End Function

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        SetChecks()
    End Sub

    ''' <summary>
    ''' Without ids, every item follows chkTodos; with ids, an item is checked only if its Key is
    ''' among them, so ids {12} over keys 5, 12, 30 checks only 12, and items that are not
    ''' DataRowView are unchecked.
    ''' </summary>
    Private Overloads Sub SetChecks(Optional ByVal pksASeleccionar As IEnumerable(Of Integer) = Nothing)
        If pksASeleccionar Is Nothing Then
            For i = 0 To ListaDocentes.Items.Count - 1
                ListaDocentes.SetItemChecked(i, chkTodos.Checked)
            Next
        Else
            For i = 0 To ListaDocentes.Items.Count - 1
                Dim drw = TryCast(ListaDocentes.Items(i), DataRowView)
                If drw IsNot Nothing Then
                    ListaDocentes.SetItemChecked(i, (pksASeleccionar.Contains(drw.Try("Key", 0))))
                Else
                    ListaDocentes.SetItemChecked(i, False)
                End If
            Next
        End If
    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lst As New List(Of String)
        If ListaDocentes.CheckedIndices.Count = 0 Then
            lst.Add("Tem que selecionar um docente.")
        End If
        Return lst
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim dc = New Dictionary(Of Integer, String)
        ' Checked rows become id-to-name pairs; rows sharing a Key collapse into one entry, the
        ' last name winning.
        For Each obj In ListaDocentes.CheckedItems
            Dim drw = TryCast(obj, DataRowView)
            If drw IsNot Nothing Then
                dc(drw.Try("Key", 0)) = drw.Try("Value", "")
            End If
        Next
        opcoes.Docentes = dc
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
