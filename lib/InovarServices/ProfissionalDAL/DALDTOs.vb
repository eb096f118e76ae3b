Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>A company that takes students of the professional courses.</summary>
    Partial Public Class DTOListaEmpresas
        ''' <summary>
        ''' Each company row read by EmpresaService.Empresas fills one instance; the key is 0 when
        ''' the column is null or missing, because RI returns 0 in both cases.
        ''' </summary>
        Public Property PK_Empresa As Integer
        ''' <summary>
        ''' Filled from the empresa column "nome", not from a column of this name. The text
        ''' properties start as "", so an instance built without a row never holds Nothing in them.
        ''' </summary>
        Public Property DesignacaoSocial As String = ""
        Public Property NIF As String = ""
        Public Property Morada As String = ""
        Public Property CP4 As String = ""
        Public Property CP3 As String = ""
        Public Property Localidade As String = ""
        Public Property Telefone As String = ""
        Public Property Email As String = ""
        Public Property CAE As String = ""
        Public Property ActividadePrincipal As String = ""
        Public Property NaturezaJuridica As String = ""
        ''' <summary>
        ''' Filled from the empresa column "representante".
        ''' </summary>
        Public Property RepresentanteEmpresa As String = ""
        Public Property CargoRepresentante As String = ""
        Public Property Observacoes As String = ""
    End Class

    ''' <summary>An absence in a support lesson summary.</summary>
    Partial Public Class DTOSumarioFaltaApoio
    End Class

    ''' <summary>The logos printed on the reports of the professional courses.</summary>
    Partial Public Class DTOLogotiposRelatoriosByte
        ''' <summary>
        ''' Byte array properties have no initializer, so each one stays Nothing until it is set.
        ''' Code that prints a logo has to allow for a missing image.
        ''' </summary>
        Public Property Logotipo_Escola As Byte()
        Public Property LogotipoEscola_Direita As Boolean
        Public Property Logotipo_ME As Byte()
        Public Property Logotipo_MT As Byte()
        Public Property Logotipo_FSE As Byte()
    End Class

    ''' <summary>A module in the schedule (cronograma) of a professional class.</summary>
    Partial Public Class DTOCronogramaModulo
        ''' <summary>
        ''' The integer properties default to 0, so a module that was never filled shows zero
        ''' periods rather than failing.
        ''' </summary>
        Public Property Numero_Ordem As Integer
        Public Property Nome_Modulo As String = ""
        Public Property Tempos_Curriculares As Integer
        Public Property Tempos_Leccionados As Integer
        Public Property Tempos_Faltam As Integer
        ''' <summary>
        ''' Start and end dates are held as text and are "" when not set. Code that compares them
        ''' has to parse them first.
        ''' </summary>
        Public Property Data_Inicio As String = ""
        Public Property Data_Conclusao As String = ""
        Public Property _TemMaisTemposAposDataFim As Boolean
        Public Property _QuantosTemposFaltamAposDataFim As Integer
    End Class

End Namespace
