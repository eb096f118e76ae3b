' Lets the user pick one report format (PDF, Word or Excel) and two options, then hands them to
' the caller's PodeImprimir callback. PopulateForm, given a class id, hides and unchecks the
' course-average option when the course's starting year is at or after the year returned for
' Portaria 235. The format checkboxes clear each other, and printing closes the form before
' calling back.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports InovarMais.Core
Imports InovarProfissionalDAL.DAL
Partial Public Class JEscolherDadosP062
    Inherits FormBase
    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Public Sub PopulateForm(ByVal FKTurma As Integer)
        Dim TurmaService As New TurmaWebService
        Dim CursoService As New CursoServiceNew
        Dim AnoLetivoPortaria235 = CursoService.GetAnoLetivoParaPortaria235("", False)
        Dim AnoInicialCurso = TurmaService.GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, FKTurma)
        ' Once hidden and unchecked, the user cannot set this option, so the callback receives
        ' False for it.
        If AnoInicialCurso >= AnoLetivoPortaria235 Then
            chkMediaCursoDecLei139.Checked = False
            chkMediaCursoDecLei139.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Checking one format clears the other two, but unchecking clears nothing. That can leave no
    ''' format selected, which BtImprimir_Click rejects.
    ''' </summary>
    Private Sub CkbPDF_CheckedChanged(sender As Object, e As EventArgs) Handles CkbPDF.CheckedChanged
        If CkbPDF.Checked Then
            chkWord.Checked = False
            CkbExcel.Checked = False
        End If
    End Sub

    Private Sub CkbExcel_CheckedChanged(sender As Object, e As EventArgs) Handles CkbExcel.CheckedChanged
        If CkbExcel.Checked Then
            chkWord.Checked = False
            CkbPDF.Checked = False
        End If
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked Then
            CkbExcel.Checked = False
            CkbPDF.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Receives the format, the course-average flag and the no-absences flag. If it is Nothing,
    ''' printing only closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of DownloadContentType, Boolean, Boolean)
    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If chkWord.Checked = False And CkbExcel.Checked = False And CkbPDF.Checked = False Then
            MyMsg.W("Não indicou o formato do relatório.", "Impressões")
            Return
        End If
        Dim ContentType As DownloadContentType
        ' The first true case wins, so Excel takes precedence over Word. Given the guard above,
        ' PDF is reached only when PDF alone is checked.
        Select Case True
            Case CkbExcel.Checked
                ContentType = DownloadContentType.Excel
            Case chkWord.Checked
                ContentType = DownloadContentType.Word
            Case Else
                ContentType = DownloadContentType.PDF
        End Select
        Me.Dispose()
        Me.Close()

        If Not PodeImprimir Is Nothing Then
            PodeImprimir(ContentType, chkMediaCursoDecLei139.Checked, chkSemFaltas.Checked)
        End If

    End Sub
End Class
