''' <summary>
''' Copies the state of the contact-data checkbox into the print options, with no validation errors
''' and no optional setup.
''' </summary>
Public Class PreImpressao_DadosContactoEE
  Implements ImPrePrintable

  Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
    Return New List(Of String) From {}
  End Function

  Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

    opcoes.IncluirDadosContactoEE = ckbIncluirDadosContactoEE.Checked

  End Sub

  ''' <summary>
  ''' Sem impl.
  ''' </summary>
  Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
  End Sub

End Class
