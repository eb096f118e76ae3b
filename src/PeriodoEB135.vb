' Groups a PeriodsEnum value, a TipoOrganizacao and an integer Id into one object.
Imports InovarServices
Imports DW
Public Class PeriodoEB135
    Public Property Periodo As PeriodsEnum
    Public Property TipoOrg As TipoOrganizacao
    Public Property Id As Integer
End Class
