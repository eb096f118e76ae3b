' Report DTOs that extend DTOReport with an IDAnoEscolarRelatorioTurmas integer and a
' PeriodoEB135, plus a subclass that adds a DTOTurmas list.
Imports InovarServices
Imports InovarServices.DALDTOs

Friend Class CrViewModelDTO
    Inherits DTOReport

    Public Property IDAnoEscolarRelatorioTurmas As Integer

    Public Property Periodo As PeriodoEB135

End Class

Friend Class CrViewModelDTOTurmas
    Inherits CrViewModelDTO

    ''' <summary>
    ''' Never initialized here, so it stays Nothing until a caller assigns a list.
    ''' </summary>
    Public Property LTurmas As List(Of DTOTurmas)

 End Class
