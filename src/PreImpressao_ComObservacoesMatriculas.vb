Imports InovarMais.Core.Web

''' <summary>
''' Implements ImPrePrintable by copying the rbtnSim checked state into the options; it never
''' reports bad data.
''' </summary>
Public Class PreImpressao_ComObservacoesMatriculas
    Implements ImPrePrintable


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        ' This list is never filled, so callers always get an empty list back.
        Dim returnValue As New List(Of String)


        Return returnValue
    End Function

    ''' <summary>
    ''' Não starts checked, so left untouched this sets ComObservacoesMatricula False.
    ''' </summary>
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComObservacoesMatricula = rbtnSim.Checked
    End Sub

    ''' <summary>
    ''' This method has an empty body, so any param passed in, including Nothing, is ignored.
    ''' </summary>
    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub


End Class
