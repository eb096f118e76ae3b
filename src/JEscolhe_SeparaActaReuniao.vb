' Dialog that gathers print options for one or more classes and hands them to a caller-supplied
' callback. The caller sets SelecionouOpcoes and calls PopulateForm with class ids, which lists
' each class's disciplines in a grid with a check column. On save, the checked radio buttons and
' boxes, the chosen format with its extension, and the ids of the checked rows are passed to the
' callback.
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarServices.EnsinoBasico

Public Class JEscolhe_SeparaActaReuniao
    Inherits FormBase

    ''' <summary>
    ''' Argument order: rbtSim, rbtnRodapeSim, content type, file extension, checked IDOferta
    ''' values, ckbAnexo, ckbDataImpressao, chkLogos, rbtnSim_NomeReduzido.
    ''' </summary>
    Public SelecionouOpcoes As Action(Of Boolean, Boolean, DownloadContentType, String, List(Of Integer), Boolean, Boolean, Boolean, Boolean)

    Private lIdTurma As List(Of Integer)

    Private Sub JEscolhe_SeparaActaReuniao_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The format choice is only changeable when the configuration allows Word printing; PDF is
        ' the default either way.
        Me.gbFormato.Enabled = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord
        Me.rbtNao.Checked = True
        Me.rbtPDF.Checked = True
    End Sub

    Public Sub PopulateForm(lIdTurma As List(Of Integer), blockWord As Boolean,
                            Optional MostraDisciplinas As Boolean = True,
                            Optional mostraConfigLogos As Boolean = True,
                            Optional textoNomeReduzido As String = Nothing)
        Me.lIdTurma = lIdTurma
        Me.rbtDoc.Enabled = Not blockWord
        chkLogos.Visible = mostraConfigLogos

        If Not String.IsNullOrEmpty(textoNomeReduzido) Then
            ' This retitles the radio button's container, not the button itself.
            rbtnSim_NomeReduzido.Parent.Text = textoNomeReduzido
        End If

        If MostraDisciplinas Then
            FillDGV()
        Else
            Me.DGDisciplinas.Rows.Clear()
            Me.gbDisciplinas.Visible = False
            ' Shrinks the form by the hidden group's height plus its top and bottom margins, so no
            ' blank gap remains.
            Me.Height -= (Me.gbDisciplinas.Height + Me.gbDisciplinas.Margin.Top + Me.gbDisciplinas.Margin.Bottom)
        End If
    End Sub

    Private Sub FillDGV()
        Me.DGDisciplinas.Rows.Clear()

        For Each idTurma As Integer In Me.lIdTurma
            ' A discipline shared by two classes yields two rows; each row's check starts from
            ' MostraNaImpressao.
            For Each Disc As TurmaService.DisciplinasTurmas In TurmaService.DaDisciplinasDaTurmasMostraOuNao(idTurma)
                Me.DGDisciplinas.Rows.Add(Disc.MostraNaImpressao, Disc.Nome)
                ' GetDisciplinasSelecionadas reads IDOferta back from this Tag.
                Me.DGDisciplinas.LastRow().Tag = Disc
            Next
        Next
    End Sub

    Private Sub cbxAll_CheckedChanged(sender As Object, e As EventArgs) Handles cbxAll.CheckedChanged
        Dim value As Boolean = Me.cbxAll.Checked

        For Each row As Gizmox.WebGUI.Forms.DataGridViewRow In Me.DGDisciplinas.Rows
            row.Cells(0).Value = value
        Next
    End Sub

    Private Function GetDisciplinasSelecionadas() As List(Of Integer)
        Dim idss As New List(Of Integer)

        For Each row As Gizmox.WebGUI.Forms.DataGridViewRow In Me.DGDisciplinas.Rows
            ' An empty check cell converts to False, so that row is skipped.
            If CBool(row.Cells(0).Value) Then
                idss.Add((TryCast(row.Tag, TurmaService.DisciplinasTurmas)).IDOferta)
            End If
        Next

        Return idss
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Dim tipoDois As DownloadContentType
        Dim extensao As String = ""

        ' Takes the first checked option; with neither checked, tipoDois keeps its default value
        ' and extensao stays empty.
        Select Case True
            Case rbtPDF.Checked
                tipoDois = DownloadContentType.Pdf
                extensao = ".pdf"
            Case rbtDoc.Checked
                tipoDois = DownloadContentType.zip
                extensao = ".zip"
        End Select

        Me.Close()
        Me.Dispose()

        If Me.SelecionouOpcoes IsNot Nothing Then
            Me.SelecionouOpcoes.Invoke(rbtSim.Checked, rbtnRodapeSim.Checked, tipoDois, extensao, GetDisciplinasSelecionadas(), ckbAnexo.Checked, ckbDataImpressao.Checked, chkLogos.Checked, rbtnSim_NomeReduzido.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Every close, including via btnSave, disposes the form.
    ''' </summary>
    Private Sub JEscolhe_SeparaActaReuniao_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
