' Lets the user pick, create or delete a named group of subjects and sends that group's subjects
' on as print options. On load it reads the academic year's subjects, sorted, and the saved
' groups, then fills the combo. Choosing a combo item drives the list box, which shows every
' subject with the group's own ones preselected. Adding, deleting and printing all save the whole
' grupos list through config, so it stays the single in-memory source of truth.
Imports InovarServices

Public Class PreImpressao_GruposDisciplinas
    Implements ImPrePrintable

    Private config As New ConfigGruposDisciplinas
    Private grupos As New List(Of ConfigGruposDisciplinas.Grupo)
    Private disciplinas As New List(Of String)

    Private Sub PreImpressao_Periodo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ano = SessionHelper.GetFromSession.AnoLectivo.Inteiro
        disciplinas = ConfigGruposDisciplinas.GetDisciplnas(ano).OrderBy(Function(x) x).ToList


        grupos = config.GetGrupos
        FillCombo()
    End Sub

    ''' <summary>
    ''' Set to False while FillCombo clears and refills the combo, so cbxGrupo_SelectedValueChanged
    ''' ignores the changes made along the way.
    ''' </summary>
    Private Populated = False

    Private Sub FillCombo()
        Populated = False
        Me.cbxGrupo.Items.Clear()
        ' The first item is a sentinel that switches the form to create mode; btnAdicionar_Click
        ' refuses that name so no group can use it.
        cbxGrupo.Items.Add("Criar novo grupo")
        For Each gr As String In (From x In grupos Select x.Nome)
            Me.cbxGrupo.Items.Add(gr)
        Next
        Populated = True
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub btnAdicionar_Click(sender As Object, e As EventArgs) Handles btnAdicionar.Click
        If Me.txtNovoGrupo.Text = "" Then
            Exit Sub
        End If

        If Trim(Me.txtNovoGrupo.Text) = "Criar novo grupo" Then
            Me.txtNovoGrupo.Text = ""
            Exit Sub
        End If

        ' A name that already exists only selects that group and saves nothing; this match is
        ' exact, while the sentinel check trims.
        If (From x In grupos Where x.Nome = Me.txtNovoGrupo.Text).Count > 0 Then
            Me.cbxGrupo.SelectedItem = Me.txtNovoGrupo.Text
        Else
            Dim gr As New ConfigGruposDisciplinas.Grupo With {
                                                            .Nome = Me.txtNovoGrupo.Text,
                                                              .Disciplinas = GetDisciplinasSelecionadas()
                                                            }
            grupos.Add(gr)
            config.SaveGrupos(grupos)
            FillCombo()
            ' The selection is set after FillCombo because refilling the combo leaves nothing
            ' selected.
            Me.cbxGrupo.SelectedItem = Me.txtNovoGrupo.Text
            FillListBox()
        End If
    End Sub

    Private Function GetDisciplinasSelecionadas() As List(Of String)
        Dim ret As New List(Of String)
        ' The result is read from the list box, so it holds subjects in list order and only those
        ' FillListBox put there.
        For Each dis As String In Me.lbDisciplinasDoGrupo.SelectedItems
            ret.Add(dis)
        Next
        Return ret
    End Function

    Private Sub FillListBox()
        Me.lbDisciplinasDoGrupo.Items.Clear()

        Dim gruposInseridos =
            (From x In grupos Where x.Nome = Me.cbxGrupo.SelectedItem).SelectMany(Function(x) x.Disciplinas).Distinct

        Dim i = 0
        For Each di As String In disciplinas
            Me.lbDisciplinasDoGrupo.Items.Add(di)
            ' The index i always matches the item just added. For example, with subjects A, B, C
            ' and a group holding B, only index 1 is selected.
            Me.lbDisciplinasDoGrupo.SetSelected(i, gruposInseridos.Contains(di))
            i += 1
        Next
    End Sub

    Private Sub cbxGrupo_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxGrupo.SelectedValueChanged
        If Not Populated Then Exit Sub

        Me.txtNovoGrupo.Visible = False
        Me.btnAdicionar.Visible = False

        Me.txtNovoGrupo.Text = ""

        If Trim(Me.cbxGrupo.SelectedItem) = "Criar novo grupo" Then
            Me.txtNovoGrupo.Visible = True
            Me.btnAdicionar.Visible = True
            Me.lbDisciplinasDoGrupo.Items.Clear()
        Else
            FillListBox()
        End If
    End Sub

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' The selected group's subjects are overwritten with the current selection before saving;
        ' with the sentinel or nothing selected, no group matches.
        UiExtensions.ForEach(From x In grupos Where x.Nome = Me.cbxGrupo.SelectedItem, _
                             Sub(x)
                                 x.Disciplinas = GetDisciplinasSelecionadas()
                             End Sub)
        config.SaveGrupos(grupos)
        opcoes.DisciplinaEB135D = GetDisciplinasSelecionadas()
    End Sub

    Private Sub btnApagar_Click(sender As Object, e As EventArgs) Handles btnApagar.Click
        ' The deletion itself runs in Apaga, which is passed to MyMsg.YN as a callback.
        MyMsg.YN("Deseja apagar o grupo selecionado ?", AddressOf Apaga)
    End Sub

    Private Sub Apaga()
        Dim gruo As String = Me.cbxGrupo.SelectedItem
        ' RemoveAll drops every group with that name; after FillCombo nothing is selected, so
        ' FillListBox shows all subjects unselected.
        grupos.RemoveAll(Function(x) x.Nome = gruo)
        config.SaveGrupos(grupos)
        FillCombo()
        FillListBox()
    End Sub
End Class
