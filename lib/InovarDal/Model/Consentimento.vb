Namespace InovarDal.Model

    ''' <summary>A consent that a guardian (encarregado de educação) gave.</summary>
    <Serializable>
    Public Class Consentimento
        Public Property Id As Integer
        Public Property IdEncarregadoEducacao As Integer
        Public Property Tipo As Integer
        Public Property CodigoConsentimento As String
    End Class

End Namespace
