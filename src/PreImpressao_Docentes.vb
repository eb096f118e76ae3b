Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarServices

Public Class PreImpressao_Docentes
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim lstErros As New List(Of String)

        If Me.cmbDocente.SelectedItem Is Nothing Then
            lstErros.Add("Tem que selecionar um docente.")
        End If

        Return lstErros

    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.PK_Docente = CInt(Me.cmbDocente.SelectedValue)
        opcoes.Docente = Me.cmbDocente.GetItemText(Me.cmbDocente.SelectedItem)
    End Sub


    Private Sub PreImpressao_Docentes_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim sessao As SessionHelper = SessionHelper.GetFromSession

        If Not Me.cmbDocente.Items.Count > 0 Then
            Dim dt As DataTable = GetDTStructure()
            AddRows(dt, GetDocentesDaTurma(sessao.Report.FK_Turma))
            Me.SetDataSource(dt)
        End If

        ' The lock applies when Pode is False for Direccao and Secretaria and the user is not a
        ' "DIRETOR DE CICLO" at one of the two singular cases tested. `And` evaluates both sides.
        If Not sessao.User.Pode(AcessoMenusAlunos.Perfis.Direccao, AcessoMenusAlunos.Perfis.Secretaria) _
                And Not (SessionHelper.GetFromSession.User.Tipos.Contains("DIRETOR DE CICLO") _
                    And (Vars.SingularCases.ColegioRalvoVan() OrElse Vars.SingularCases.ColegioDrarafen())) Then
            ' The user's own ID becomes the selection, and disabling the combo stops them from
            ' picking another teacher.
            Me.cmbDocente.SelectedValue = sessao.User.IDProfessor
            Me.cmbDocente.Enabled = False
        End If

    End Sub


#Region "DataSource"

    Private Function GetDTStructure() As DataTable
        Dim dt As New DataTable
        dt.SetStructure
        Return dt
    End Function

    Private Sub AddItemAll(ByRef dt As DataTable)
        ' Key 0 is the "all" row; it sorts with the others by its text because SetDataSource sorts
        ' on Value.
        AddRow(dt, 0, "<Todos>")
    End Sub

    Private Sub AddRows(ByRef dt As DataTable, ByVal dic As Dictionary(Of Integer, String))
        For Each kvp As KeyValuePair(Of Integer, String) In dic
            AddRow(dt, kvp.Key, kvp.Value)
        Next
    End Sub

    Private Sub AddRow(ByRef dt As DataTable, ByVal key As Integer, ByVal value As String)
        dt.Rows.Add(key, value)
        dt.AcceptChanges()
    End Sub

    Private Sub SetDataSource(ByVal dt As DataTable)
        ' The combo shows the Value column as text and returns the Key column as SelectedValue.
        cmbDocente.SetDataSource(dt.Sort("Value", True), "Key", "Value")
    End Sub

#End Region

#Region "Codigo reutilizado UserControl ListagemDocentes _ UserControl DistribuicaoDocentes"
    Private Function GetDocentes(ByVal anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim dicDocentes As Dictionary(Of Integer, String) = New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout().DaListaProfessores(anoLectivo, 1, True, False)
        Return dicDocentes
    End Function

    Private Function GetDocentesDaTurma(ByVal pkTurma As Integer) As Dictionary(Of Integer, String)
        Dim dicDocentes As New Dictionary(Of Integer, String)
        For Each dp As InovarServices.DALDTOs.DTOProfessoresDaDisciplina In New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout().DaListaProfessoresTurma(pkTurma)
            ' Index assignment keeps one entry per teacher, so a teacher who teaches several
            ' subjects in the class appears once, with the last name read.
            dicDocentes(dp.FK_Professor) = dp.Professor
        Next
        Return dicDocentes
    End Function
#End Region

#Region "IOptionalMethod"
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

        ' Only a single-argument call is acted on; null or other lengths are ignored.
        If param Is Nothing Then Exit Sub
        If param.Length <> 1 Then Exit Sub

        If param(0) = TipoCarregamento.Todos Then

            Dim sessao As SessionHelper = SessionHelper.GetFromSession

            Dim dt As DataTable = GetDTStructure()
            AddItemAll(dt)
            AddRows(dt, GetDocentes(sessao.AnoLectivo.Inteiro))
            Me.SetDataSource(dt)

        End If

    End Sub


    Public Enum TipoCarregamento
        Todos
        Turma
    End Enum
#End Region

End Class
