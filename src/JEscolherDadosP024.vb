Imports Gizmox.WebGUI.Forms
Imports InovarServices.DALDTOs
Imports InovarServices.Profissional
Public Class JEscolherDadosP024
    ''' <summary>
    ''' Arguments: teacher keys, start date, end date, show print date, order students by process
    ''' number.
    ''' </summary>
    Public PodeImprimir As Action(Of List(Of Integer), Date, Date, Boolean, Boolean) ' lista de professores indicados
    ' As datas máximas e minimas foram necessárias criar por causa dos alerts do carteira de trabalho dos professores
    <System.ComponentModel.Browsable(False)>
    Public Property Data_Minima As Date
    <System.ComponentModel.Browsable(False)>
    Public Property Data_Maxima As Date
    Private _DataInicial As String = ""

    Private Sub btOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOk.Click
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de inicio não pode ser maior do que a data de fim.", "Validação de informação")
            Exit Sub
        End If


        ' Só mostra mensagem quando tem a opção de apresentar total de faltas por ano lectivo ligada
        If ApplicationHelper.GetFromApplication().Config_profissional.ConfigTotalFaltasPorAnoLectivo = True Then

            'Data inicio : a data de inicio já não pode sair fora dos o intervalo de datas do ano lectivo selecionado
            If DTPDataInicio.Value.Date < Data_Minima Then
                ' Both bounds are inclusive because only the date part of each picker is compared.
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            ElseIf DTPDataInicio.Value.Date > Data_Maxima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub

            End If

            'Data Fim : a data de fim já não pode sair fora dos o intervalo de datas do ano lectivo selecionado
            If DTPDataFim.Value.Date < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            ElseIf DTPDataFim.Value.Date > Data_Maxima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If

        End If

        Dim Professores As New List(Of Integer)
        For Each r As DataGridViewRow In DG.Rows
            ' CBool of an untouched cell value (Nothing) gives False, so such rows are not
            ' selected.
            If CBool(r.Cells(ckbProfessor.Index).Value) = True Then
                ' Tag holds the DTOProfessores set in PopulateForm.
                Dim Professor = r.Tag
                Professores.Add((CType(Professor, DTOProfessores).PK_Professor))
            End If
        Next
        If Professores.Count = 0 Then
            MyMsg.W("Não indicou nenhum professor", "Imprimir")
            Exit Sub
        End If
        ' The popup is closed before the callback runs, and the values passed are read from its
        ' controls after that.
        Me.Dispose()
        Me.Close()
        If Not PodeImprimir Is Nothing Then
            Me.PodeImprimir(Professores, Me.DTPDataInicio.Value, Me.DTPDataFim.Value, chkDataImpressao.Checked, chkOrdemProcesso.Checked)
        End If
    End Sub

    Sub PopulateForm(ByVal DataInicio As Date, ByVal MostraDataImpressao As Boolean, ByVal MostraOpcaoOrdemAlunos As Boolean, LFKsTurma As List(Of Integer), FKProfessor As Integer)

        Me.DTPDataInicio.Value = DataInicio
        _DataInicial = DataInicio.ToShortDateString
        Me.DTPDataFim.Value = Date.Now
        Me.chkDataImpressao.Visible = MostraDataImpressao
        Me.chkOrdemProcesso.Visible = MostraOpcaoOrdemAlunos

        If MostraOpcaoOrdemAlunos AndAlso EnsinoBasico.Vars.SingularCases.EscolaProfissionalIxtalor Then
            Me.chkOrdemProcesso.Checked = ApplicationHelper.GetFromApplication().Config_profissional.NumPautaTurmaProcesso
        End If

        Me.Cursor = Cursors.WaitCursor
        'As listas não têm que ser carregadas com a data para ser selecionado o professor titular.
        Dim Professores = (New InovarServices.Profissional.UtilsProfessorService()).GetListaProfessores(LFKsTurma)
        For Each Professor As InovarServices.DALDTOs.DTOProfessores In Professores
            ' FKProfessor 0 lists every teacher of the classes; any other value keeps only that
            ' teacher.
            If FKProfessor <> 0 AndAlso Professor.PK_Professor <> FKProfessor Then Continue For
            Me.DG.Rows.Add(Professor.Nome)
            Me.DG.LastRow.Tag = Professor
        Next
        ' Pre-ticks the first row when the grid holds exactly one teacher (LastRow skips the blank
        ' row for a new entry).
        If Me.DG.LastRow IsNot Nothing AndAlso Me.DG.LastRow.Index = 0 Then Me.DG.Rows(0).Cells(ckbProfessor.Name).Value = True

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub JEscolherProfessoresP070_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' An empty _DataInicial means PopulateForm has not run, since it always stores a non-empty
        ' date string; only then does Load choose default dates.
        If _DataInicial = "" Then
            ' Both comparisons are inclusive and use today's date without the time of day;
            ' outside the range both dates fall back to Data_Minima.
            If Date.Today >= Data_Minima And Date.Today <= Data_Maxima Then
                Me.DTPDataInicio.Value = Date.Now
                Me.DTPDataFim.Value = Date.Now
            Else
                Me.DTPDataInicio.Value = Data_Minima
                Me.DTPDataFim.Value = Data_Minima
            End If
        End If

    End Sub

    ''' <summary>
    ''' CheckBox1 ticks or clears every teacher row at once.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Me.DG.Visible = False

        For Each row As DataGridViewRow In Me.DG.Rows
            row.Cells(ckbProfessor.Index).Value = CheckBox1.Checked
        Next

        Me.DG.Visible = True
    End Sub
End Class
