' Offers a combo of evaluation dates for a vocational module in one class and writes the chosen
' date into the PrePrintDTO. On load the control registers on the Bus for module-selection
' messages. Each message refills the combo from MatriculaService using the module key and the
' class key, which OpcionalMethod must have stored first. BadDataOn rejects an empty selection.
Imports System.Data
Imports InovarMais.Core
Imports InovarMais.Core.Bus
Imports InovarMais.Core.Extensions

Public Class PreImpressao_DatasAvaliacaoModuloVocacional
    Inherits InovarMais.Core.Web.UserControlBase

    Implements ImPrePrintable, IHandle(Of Msg.AlterouModuloVocacionalSelecionadoPrePrint)

    Private _pkTurma As Integer

#Region " Extraido de ImPrePrintable "
    Public Overloads ReadOnly Property Identity As String
        Get
            Return MyBase.SessionId
        End Get
    End Property

    Public Overloads Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn

        Dim badList As New List(Of String)

        If cmbData.SelectedItem Is Nothing Then
            badList.Add("Tem que selecionar uma data.")
        End If

        Return badList

    End Function
    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' Only the first parameter is read, converted with Utils.CInteger into the class key. A
        ' null or empty array leaves the previous key in place, which is 0 before any call.
        If param IsNot Nothing AndAlso param.Count <> 0 Then
            Dim type = param.First
            _pkTurma = Utils.CInteger(type)
        End If
    End Sub
#End Region

    Public Overloads Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        ' Reads the Key column back as DateTime, using the fixed fallback date given here when no
        ' usable item is selected.
        opcoes.DataAvaliacaoModuloVocacional = cmbData.GetSelectedItem(Of DateTime)("Key", New Date(1900, 1, 1))

    End Sub

    Public Sub React(message As Msg.AlterouModuloVocacionalSelecionadoPrePrint) _
        Implements IHandle(Of Msg.AlterouModuloVocacionalSelecionadoPrePrint).React
        PreencheDatasAvaliacaoModulo(message.PK_ModuloVocacional)
    End Sub

    Private Sub PreencheDatasAvaliacaoModulo(ByVal pkModulo As Integer)

        Dim dt As New DataTable()
        dt.SetStructure(Of Date, String)()

        Dim matriculaService As New InovarServices.EnsinoBasico.Vocacional.MatriculaService()
        For Each datas In matriculaService.ListarDatasDeAvaliacaoAoModuloDaTurma(pkModulo, _pkTurma)
            ' Key keeps the date itself so Print can read it back, and Value holds the zero-padded
            ' day-month-year text shown in the combo.
            dt.Rows.Add(datas, datas.To_ddmmyyyy_ZeroPadded)
        Next

        cmbData.SetDataSource(dt, "Key", "Value")

    End Sub

    Private Sub PreImpressao_DatasAvaliacaoModuloVocacional_Load(sender As Object, e As EventArgs) Handles Me.Load
        Bus.Register(Of Msg.AlterouModuloVocacionalSelecionadoPrePrint)(Me)
    End Sub


End Class
