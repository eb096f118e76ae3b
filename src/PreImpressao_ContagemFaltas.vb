' Chooses whether absences are counted per course or by configuration. OpcionalMethod takes a
' turmaId and loads its ConfigTurmaSumario through the extra-data service. It then preselects the
' matching radio button. Print reports whether the per-course button is checked, and validation
' yields no errors.
Imports InovarServices
Imports InovarDal.DataStructRegular

Public Class PreImpressao_ContagemFaltas
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the WebGUI Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lstErros As New List(Of String)

        Return lstErros
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ContagemFaltasPorCurso = rbtnFaltasCurso.Checked
    End Sub

    Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        If Not param Is Nothing AndAlso param.Count <> 0 Then
            ' Only a numeric first element is used. It is converted to Integer, so the string "12"
            ' gives turmaId 12.
            If IsNumeric(param.First()) Then
                Dim turmaId As Integer = param.First()

                Dim dadosTurma As ConfigTurmaSumario
                dadosTurma = DirectCast(New DadosExtraTurmaService(), IDadosExtraTurmaService).Get(Of ConfigTurmaSumario)(turmaId)

                If dadosTurma.CalcularFaltasCEFPorCurso Then
                    rbtnFaltasCurso.Checked = True
                Else
                    rbtnFaltasConfig.Checked = True
                End If
            End If
        End If
    End Sub

End Class
