Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL.DALDTOs

Public Class JEscolherDadosP112

    Private sTurma As New InovarProfissionalDAL.DAL.TurmaService

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PreencheListaDisciplinas(ByVal IDTurma As Integer, ByVal FKDisciplina As Integer)

        Dim dt As New DataTable
        Dim pkOFERTACURRICULAR = 0

        'ANTES DE CRIAR PROCEDIMENTO, MAIS ABAIXO, PARA CRIAÇÃO DA LISTA DE CHECKBOX
        'TESTAVA O NÚMERO DE REGISTOS DE NOTAS EXISTENTES EM PL_PAUTA, PARA CALCULAR
        'OS DADOS A PARTIR DA MESMA. COM O PROCEDIMENTO PASSA A TER COMO REFERÊNCIA
        'UM SELECT DA DAL, E REPLICA NOTA X RUBRICAS. PARA QUE AS DISCIPLINAS APARE_
        'ÇAM TODAS AULANDO NAD COLUNA 'CLASSIFICAÇÃO', ENTENDE-SE O ACIMA REFERIDO
        'COMO O MOTIVO PELO QUAL AS DISCIPLINAS ESTÃO A SER RECUPERADAS A PARTIR DA 
        'TABELA bo_oferta_curricular
        'forcei a alteracao do procedimento para obter pk_oferta_curricular
        '*****************************************************************************
        Me.Cursor = Cursors.WaitCursor

        With dt
            .Columns.Add("ID", GetType(System.Int32))
            .Columns.Add("Descricao", GetType(System.String))
            .AcceptChanges()
        End With

        For Each c As DTODisciplinasTurma In sTurma.DaListaDisciplinasTurma(IDTurma, 0, False)
            ' The list is keyed by curricular offer, not by subject, so the viewed subject's offer
            ' key is captured here. Only the first matching offer is kept, and if none matches the
            ' key stays 0.
            If c.Pk_Disciplina = FKDisciplina AndAlso pkOFERTACURRICULAR = 0 Then pkOFERTACURRICULAR = c.Pk_OfertaCurricular
            dt.Rows.Add(c.Pk_OfertaCurricular, c.NomeExtenso)
            dt.AcceptChanges()
        Next

        Me.lstDisciplinas.DataSource = dt.DefaultView
        Me.lstDisciplinas.DisplayMember = "Descricao"
        Me.lstDisciplinas.ValueMember = "ID"

        'marca a disciplina selecionada
        For i = 0 To Me.lstDisciplinas.Items.Count - 1
            If CInt(DirectCast(Me.lstDisciplinas.Items(i), DataRowView)("ID")) = pkOFERTACURRICULAR Then
                Me.lstDisciplinas.SetItemChecked(i, True)
                Exit For
            End If
        Next

        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Must be called after construction, otherwise the subject list stays empty.
    ''' </summary>
    Public Sub PopulateForm(ByVal IDTurma As Integer, ByVal FKDisciplina As Integer)

        PreencheListaDisciplinas(IDTurma, FKDisciplina)

    End Sub

    'Fechar e libertar memória
    Private Sub BtFechar_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Dispose()
        Me.Close()

    End Sub

    Private Sub BtGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtImprimir.Click

        Dim LstDisc As New List(Of String)
        Dim RV As DataRowView

        For i = 0 To Me.lstDisciplinas.Items.Count - 1
            If Me.lstDisciplinas.GetItemChecked(i) = True Then
                RV = DirectCast(Me.lstDisciplinas.Items(i), DataRowView)
                ' Each entry is the offer key and the subject name joined by "#".
                LstDisc.Add(CStr(RV("ID")) & "#" & CStr(RV("Descricao")))
            End If
        Next

        ' An empty selection keeps the pop-up open.
        If LstDisc.Count = 0 Then
            MyMsg.W("Não indicou nenhuma Disciplina.", "Impressões")
            Exit Sub
        End If

        Me.Dispose()
        Me.Close()

        ' With no handler assigned, the selection is dropped after the pop-up closes.
        If Not PodeImprimir Is Nothing Then
            PodeImprimir.Invoke(LstDisc, CkFaltasRecup.Checked, Me.chkJuntarFaltasDisc.Checked, Me.chkExcel.Checked)
        End If

    End Sub

    ''' <summary>
    ''' Applies to every row, so unticking also clears the pre-ticked subject.
    ''' </summary>
    Private Sub chkTodos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTodos.CheckedChanged

        For i = 0 To Me.lstDisciplinas.Items.Count - 1
            Dim RV = DirectCast(Me.lstDisciplinas.Items(i), DataRowView)
            Me.lstDisciplinas.SetItemChecked(i, Me.chkTodos.Checked)
        Next


    End Sub

    ''' <summary>
    ''' Arguments are the chosen entries, then count recovered absences, treat disciplinary absences
    ''' as unjustified, and print to spreadsheet, in that order.
    ''' </summary>
    Public PodeImprimir As Action(Of List(Of String), Boolean, Boolean, Boolean)


End Class
