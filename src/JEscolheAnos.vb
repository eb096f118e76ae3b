' Lets the user pick a school year from a combo box and passes the choice to the caller.
' PopulateForm must run first to bind the year list to cbxAnos. Clicking btImprimir then closes
' the form and raises SelecionouAno with the selected key, which is an internal id, not the
' displayed year number.
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques

Public Class JEscolheAnos
    Inherits InovarMais.Core.Web.FormBase

    Dim sTurmas As New InovarServices.EnsinoBasico.TurmaService
    Private fill As Boolean
    ''' <summary>
    ''' Carries the selected key from cbxAnos, from 5 to 16.
    ''' </summary>
    Public Event SelecionouAno(ByVal idAnoEscolar As Integer)

    ''' <summary>
    ''' Função para popular o controle
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PopulateForm()
        Me.FillCbxAnos()
    End Sub

    Private Sub FillCbxAnos()
        Dim dt As New DataTable
        Me.fill = False
        '-- Criando colunas ---------------------------------------------------------------------------------------------------------
        dt.Columns.Add("key", GetType(Integer))
        dt.Columns.Add("value", GetType(String))
        dt.AcceptChanges()
        '----------------------------------------------------------------------------------------------------------------------------

        '-- Populando cbxAnos ------------------------------------------------------------------------------------------------------
        Dim sCurriculos As New InovarServices.EnsinoBasico.CurriculosServiceNovoLayout
        ' Keys run four above the displayed year: "1º" yields key 5 and "12º" yields 16.
        dt.Rows.Add(5, "1º")
        dt.Rows.Add(6, "2º")
        dt.Rows.Add(7, "3º")
        dt.Rows.Add(8, "4º")
        dt.Rows.Add(9, "5º")
        dt.Rows.Add(10, "6º")
        dt.Rows.Add(11, "7º")
        dt.Rows.Add(12, "8º")
        dt.Rows.Add(13, "9º")
        dt.Rows.Add(14, "10º")
        dt.Rows.Add(15, "11º")
        dt.Rows.Add(16, "12º")
        dt.AcceptChanges()
        ' With ValueMember set to key, SelectedValue returns the Integer key, which
        ' btImprimir_Click converts with CInt.
        Me.cbxAnos.DataSource = dt.DefaultView
        Me.cbxAnos.ValueMember = "key"
        Me.cbxAnos.DisplayMember = "value"
        '----------------------------------------------------------------------------------------------------------------------------

        Me.fill = True
    End Sub

#Region "EVENTOS"

    Private Sub btImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImprimir.Click
        Me.Close()
        Me.Dispose()
        ' Raised after Close and Dispose, so subscribers get the year id once the form is already
        ' closed.
        RaiseEvent SelecionouAno(CInt(Me.cbxAnos.SelectedValue))
    End Sub

    Private Sub JEscolheAnos_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub


#End Region
End Class
