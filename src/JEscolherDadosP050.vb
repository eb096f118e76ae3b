' Popup form for choosing which subjects and output options to use when printing the minutes
' selected in session. PopulateForm loads the classes linked to those minutes, gathers each
' class's subjects into the grid and adds every row ticked. The print button collects the ticked
' subject IDs from the row tags, closes the form and passes the format and option flags to the
' PodeImprimir delegate. The caller must set PodeImprimir and call PopulateForm before the form is
' used.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web

Public Class JEscolherDadosP050
    Inherits FormBase


    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' preenchimento do formulário do popup de escolha de dados
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PopulateForm()

        ' ID of the selected minutes, used to filter their class links.
        Dim skey As Integer = SessionHelper.GetFromSession.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDT

        Dim reads As New InovarProfissionalDAL.DAL.EquipaPedagogicaActasTurmaCollection()
        reads.Where(InovarProfissionalDAL.DAL.EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, skey)
        reads.Load()

        ' One entry per link row, so a class linked twice is processed twice; the dictionary below
        ' removes the repeated subjects.
        Dim lTurma As List(Of Integer) = (From x In reads Select x.Fk_Turma).ToList

        Me.chkWord.Enabled = SessionHelper.GetFromSession.ReportProfissional.Reporting_Actas_ActaDireccaoTurmaCanUseWord

        Dim srv As New InovarProfissionalDAL.DAL.TurmaService
        ' The formula values are built once for the school and reused for every class in the loop.
        Dim lFormula As Dictionary(Of Integer, Double) = New InovarProfissionalDAL.DAL.UtilService().ConstroiValorFormulaParaMinutosTempoLectivo(ApplicationHelper.GetFromApplication.Escola.ID, ApplicationHelper.GetFromApplication.Escola_Profissional.CodigoMISI)
        Dim daoutil As New InovarProfissionalDAL.DAL.UtilService
        Dim listaDisciplinas As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        For Each idTurma In lTurma
            For Each d In srv.DaListaDisciplinasTurma(idTurma, daoutil.DaValorFormulaParaMinutosTempoLectivo(idTurma, lFormula, 0), False)
                ' Keyed by subject ID, so a subject shared by several classes gives one row, and
                ' the last class read sets its name.
                listaDisciplinas(d.Pk_Disciplina) = d.NomeExtenso
            Next
        Next

        For Each item In listaDisciplinas
            DG.Rows.Add(item.Value, True)
            ' The subject ID is kept in the row tag and read back when printing.
            DG.LastRow.Tag = item.Key
        Next

    End Sub

    Private Sub CkbPDF_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CkbPDF.CheckedChanged
        ' PDF and Word exclude each other, but both may be unchecked, and then the format stays
        ' PDF.
        If CkbPDF.Checked Then
            Me.chkWord.Checked = False
        End If

    End Sub

    Private Sub chkWord_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkWord.CheckedChanged

        If chkWord.Checked Then
            Me.CkbPDF.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' imprime as atas
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtImprimir_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click

        Dim contentType As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.Pdf

        If Me.chkWord.Checked Then
            contentType = InovarMais.Core.Shared.DownloadContentType.MSWord
        End If
        ' Filled from the ticked rows before the form is closed.
        Dim pList As List(Of Integer) = New List(Of Integer)

        For Each d As DataGridViewRow In DG.Rows

            If CBool(d.Cells(ckbDisciplina.Index).Value) = True Then
                pList.Add(CInt(d.Tag))
            End If

        Next

        Me.Dispose()
        Me.Close()

        ' If no handler is assigned, the form closes without printing.
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(contentType, Me.chkNovaFolha.Checked, Me.chkNaoImprimeData.Checked, Me.chkOrdemTrabalhos.Checked, Me.ckbIncluirAnexos.Checked, pList, Me.chkNomeReduzido.Checked)
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged

        Me.DG.Visible = False
        ' Sets every row's subject checkbox to match the select-all box.
        For Each d As DataGridViewRow In DG.Rows

            d.Cells(ckbDisciplina.Index).Value = CheckBox1.Checked

        Next
        Me.DG.Visible = True
    End Sub
    ''' <summary>
    ''' Arguments in order: format, new page, no date, agenda, attachments, subject IDs, short name.
    ''' </summary>
    Public PodeImprimir As Action(Of InovarMais.Core.Shared.DownloadContentType, Boolean, Boolean, Boolean, Boolean, List(Of Integer), Boolean)
End Class
