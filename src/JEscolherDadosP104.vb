''' <summary>
''' Pop-up that returns the ticked month ids and a report format to its caller through PodeImprimir.
''' </summary>
Public Class JEscolherDadosP104

#Region "Propriedades"
    ''' <summary>
    ''' Devolve ou atribui ao formulário uma dataTable com os meses disponíveis para impresão do objeto de estudo
    ''' </summary>
    ''' <value>DataTable: tabela com vários meses</value>
    ''' <returns>DataTable: tabela com vários meses</returns>
    ''' <remarks>POSSÍVEIS COLAB_ID DE TABELAS FK: PK_Mes, Mes</remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property DT_Meses As DataTable
#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' Método para passar os dados para o formulário
    ''' </summary>
    Public Sub PopulateForm()

        ' DT_Meses must be set first and hold columns Mes and PK_Mes; the list items become
        ' DataRowView rows of this view.
        Me.chkMeses.DataSource = Me.DT_Meses.DefaultView
        Me.chkMeses.DisplayMember = "Mes"
        Me.chkMeses.ValueMember = "PK_Mes"

    End Sub

#End Region

#Region " Delegados"
    ''' <summary>
    ''' Este delegado é executado no caso de ser pedido para gerar certificado ao formulário chamador
    ''' A classe chamadora deverá ter um método compativel com este para anexar a este evento.
    ''' </summary>
    ''' <param name="idsMeses">Identificador do mês escolhido par imprimir</param>
    ''' <param name="docType">Tipo de docuemnto Word ou outro</param>
    Public PodeImprimir As Action(Of List(Of Integer), InovarMais.Core.Shared.DownloadContentType)

#End Region

#Region "EventHandlers"

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        Dim IDSMES As New List(Of Integer)
        ' No ticked month gives an empty list, which is still passed on because months are
        ' optional.
        For i As Integer = 0 To Me.chkMeses.Items.Count - 1
            If Me.chkMeses.GetItemChecked(i) = True Then

                Dim mesid As Integer = CType(CType(chkMeses.Items(i), DataRowView)("PK_Mes"), Integer)
                IDSMES.Add(mesid)
            End If
        Next

        Dim FormatoImprimir As InovarMais.Core.Shared.DownloadContentType
        FormatoImprimir = 0
        ' Word wins over Excel; with no box ticked this falls to the same value as PDF.
        If Me.chkWord.Checked Then
            FormatoImprimir = 2
        ElseIf Me.CkbExcel.Checked Then
            FormatoImprimir = 1
        Else
            FormatoImprimir = 4
        End If

        ' Unhooked so closing does not dispose a second time; the month list and format are
        ' locals, so the callback can still run after Dispose.
        RemoveHandler FormClosing, AddressOf JEscolherMes_FormClosing
        Me.Close()
        Me.Dispose()
        If PodeImprimir IsNot Nothing Then PodeImprimir(IDSMES, FormatoImprimir)

    End Sub

    ''' <summary>
    ''' Setting the other boxes to False re-enters their handlers, which do nothing when unchecked.
    ''' </summary>
    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If Me.chkWord.Checked Then
            Me.CkbExcel.Checked = False
            Me.CkbPDF.Checked = False
        End If
    End Sub

    Private Sub CkbExcel_CheckedChanged(sender As Object, e As EventArgs) Handles CkbExcel.CheckedChanged
        If Me.CkbExcel.Checked Then
            Me.chkWord.Checked = False
            Me.CkbPDF.Checked = False
        End If
    End Sub

    Private Sub CkbPDF_CheckedChanged(sender As Object, e As EventArgs) Handles CkbPDF.CheckedChanged
        If Me.CkbPDF.Checked Then
            Me.chkWord.Checked = False
            Me.CkbExcel.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Função para libertar RAM
    ''' </summary>
    Private Sub JEscolherMes_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing without printing never calls PodeImprimir.
        Me.Dispose()
    End Sub


#End Region

End Class
