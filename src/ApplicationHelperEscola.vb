''' <summary>
''' Holds one school's identification, management, contact, region, logo, licence and
''' identity-document data as plain settable properties, with ID starting at 1 and most text fields
''' starting empty rather than Nothing, though CodigoMunicipio and NumeroDocIdent start as Nothing.
''' CodigoMISIInteiro turns the text code into a number through Integer.TryParse, giving 0 when the
''' text is empty, non-numeric or beyond Integer range, so "123456" yields 123456 and "12A" yields
''' 0. TipoDocIdent and ValidadeDocIdent are nullable, so an unset value stays distinct from zero or
''' a default date.
''' </summary>
Public Class ApplicationHelperEscola

    Public Property ID As Integer = 1
    Public Property CodigoMISI As String = ""
    Public Property NIF As String = ""
    Public Property TipoContracto As Integer
    Public Property TipoChefeServicosAdministrativos As String = ""
    Public Property TipoOrgaoGestao As String = ""
    Public Property NomeOrgaoGestao As String = ""
    Public Property NomeChefeServicos As String = ""
    Public Property Nome As String = ""
    Public Function CodigoMISIInteiro() As Integer
        Dim _codigoMISI As Integer = 0
        Integer.TryParse(Me.CodigoMISI, _codigoMISI)
        Return _codigoMISI
    End Function
    Public Property Morada As String = ""
    Public Property CodigoPostal As String = ""
    Public Property Telefone As String = ""
    Public Property Telemovel As String = ""
    Public Property Fax As String = ""
    Public Property Email As String = ""
    Public Property Freguesia As String = ""
    Public Property Concelho As String = ""
    Public Property Distrito As String = ""
    Public Property NomeImpressao As String = ""
    Public Property LocalidadeImpressao As String = ""
    Public Property Continente As Boolean
    Public Property Acores As Boolean
    Public Property Madeira As Boolean
    Public Property Privada As Boolean
    Public Property Logotipo As Byte()
    Public Property LicencaPrograma As InovarMais.Core.Shared.LicenseWeb
    'Para os documentos de identificação
    Public Property Municipalizada As Boolean
    Public Property CodigoMunicipio As String
    Public Property EscolaE360 As Boolean
    Public Property TipoDocIdent As Integer?
    Public Property NumeroDocIdent As String
    Public Property ValidadeDocIdent As Date?
End Class
