Imports InovarProfissionalDAL.DAL
''' <summary>
''' Dialog that gathers print options from its checkboxes and an ordinance text box, then passes
''' them to a callback the caller assigns. The caller may call PopulateForm first to reveal the
''' ordinance field and prefill it from the class's course. Two of the checkboxes are kept mutually
''' exclusive.
''' </summary>
Public Class JEscolherDadosP023

    ''' <summary>
    ''' Receives, in order, CkbTodosAlunos, chkWord, chkPrimOutorgEscola, chkMostraDadosEE, the
    ''' txtPortaria text and chkSemEmpresa.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, String, Boolean)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        Me.Dispose()
        Me.Close()
        ' With no callback assigned, the button only closes the dialog.
        If (Me.PodeImprimir IsNot Nothing) Then
            Me.PodeImprimir(Me.CkbTodosAlunos.Checked, Me.chkWord.Checked, Me.chkPrimOutorgEscola.Checked, Me.chkMostraDadosEE.Checked, Me.txtPortaria.Text, Me.chkSemEmpresa.Checked)
        End If
    End Sub

    Public Sub PopulateForm(ByVal MostraPortaria As Boolean, ByVal FKTurma As Integer)

        If MostraPortaria Then
            Me.lblPortaria.Visible = True
            Me.txtPortaria.Visible = True
            ' When MostraPortaria is False, the field stays hidden and keeps whatever text it
            ' already had, which is still passed to the callback.
            Me.txtPortaria.Text = (New CursoService).DaPortariaCursoPelaTurma(FKTurma, 0)
        End If

    End Sub

    Private Sub chkSemEmpresa_CheckedChanged(sender As Object, e As EventArgs) Handles chkSemEmpresa.CheckedChanged

        ' Clearing the other box re-enters its handler, which acts only when checked, so the pair
        ' stays exclusive without looping.
        If Me.chkSemEmpresa.Checked Then
            Me.chkPrimOutorgEscola.Checked = False
        End If

    End Sub

    Private Sub chkPrimOutorgEscola_CheckedChanged(sender As Object, e As EventArgs) Handles chkPrimOutorgEscola.CheckedChanged

        ' Mirror of chkSemEmpresa's handler: checking this box clears that one.
        If Me.chkPrimOutorgEscola.Checked Then
            Me.chkSemEmpresa.Checked = False
        End If

    End Sub

End Class
