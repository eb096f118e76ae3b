''' <summary>
''' Turns the checked radio button into the student-name format in the print options, with no
''' validation errors and no optional setup.
''' </summary>
Public Class PreImpressao_FormatoNomeAluno
  Implements ImPrePrintable

  Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
    Return New List(Of String) From {}
  End Function

  Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
		If rbtnCompleto.Checked Then
			opcoes.FormatoNomeAluno = InovarServices.FormatoNomeAluno.Completo
		ElseIf rbtnOmitido.Checked Then
			opcoes.FormatoNomeAluno = InovarServices.FormatoNomeAluno.Omitido
		Else
			opcoes.FormatoNomeAluno = InovarServices.FormatoNomeAluno.Abreviado
		End If
  End Sub

  ''' <summary>
  ''' Sem impl.
  ''' </summary>
  Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
  End Sub

End Class
