Imports InovarMais.Core.Extensions
Imports i9.Services.Reports

Public Class PreImpressao_DataPlano
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

#Region "Public Methods"

    ''' <summary>
    ''' Contém a lógica de verificação dos parâmetros de opções escolhidas. Verifica se os mesmos estão de acordo
    ''' com as normas especificada por este objecto. Por exemplo, verifica se as datas de início de ano lectivo não é inferior
    ''' a da aula em questão
    ''' </summary>
    ''' <returns></returns>
    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn

        Dim sess As SessionHelper = SessionHelper.GetFromSession
        Dim lstErr As New List(Of String)

        ' Only the day counts here, and the time carried by the picker is dropped before comparing
        ' with the active year bounds.
        If Not dtpData.Value.Date.IsBetween(sess.AnoLectivo.Inicio1PGlobal, sess.AnoLectivo.Fim3PGlobal) Then
            lstErr.Add("A data não pode estar fora do alcance do ano letivo ativo.")
        End If

        Return lstErr

    End Function

    '*****************************************************************************************************
    'EXECUTAR 
    'PROCESSAR OS DADOS DO USER CONTROL 
    '*****************************************************************************************************
    Public Sub [Print](ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        ' The value is passed unchanged, so it can still carry the time of day set from Now at
        ' load.
        opcoes.DataPlanoTurma = Me.dtpData.Value
    End Sub

#End Region

#Region "Events"


    ''' <summary>
    ''' Today may lie outside the active year, and BadDataOn then rejects it until another date is
    ''' chosen.
    ''' </summary>
    Private Sub PreImpressao_Data_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'initializa as datas a mostrar no user control
        Me.dtpData.Value = Now()
    End Sub

#End Region

#Region "ImPrePrintable"

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        '*****************************************************************************************************
        'MÉTODO OPCIONAL PARA PRE-PREPARAR O USER CONTROL.
        'COLOCAR AQUI O QUE FOR PRECISO FAZER NO USER CONTROL COM BASE EM PARAMETROS.
        '*****************************************************************************************************

        If param IsNot Nothing AndAlso param.Length <> 0 Then

            ' Only the first parameter is used, as the group box caption, and null or empty input
            ' keeps the designer text.
            Me.GroupBox2.Text = CStr(param(0))

        End If

    End Sub

#End Region

End Class
