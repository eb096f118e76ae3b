' Layout Relatorios.Alunos.AN11: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' AN11 follows the same three-route pattern as AN10 (constructor values, a header through
    ''' SetCabecalhoDaTabela, rows through AddRows), but with its own keys and an Object-typed row
    ''' parameter.
    ''' </summary>
    Public Class AN11
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN11"
            DocumentName = "AN11"
        End Sub

        ''' <summary>
        ''' There are 21 parameters against AN10's 22, because _ComSombreado is absent; every later
        ''' argument shifts by one, so escondeData is the 14th argument here but the 15th in AN10,
        ''' and the value after escondeSecretario goes under "valor18" here but "valor19" there.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As String, valor6 As Object, valor7 As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor18 As String, valor19 As String, observacoes As Object, valor21 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "valor7", valor7)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor18", valor18)
            Global.Relatorios.Conteudo.Recebe(Me, "valor19", valor19)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoes", observacoes)
            Global.Relatorios.Conteudo.Recebe(Me, "valor21", valor21)
        End Sub

        ''' <summary>
        ''' detailData is typed Object, so the compiler doesn't check that it is a list of
        ''' Formula.Nota, unlike AN10's AddRows; it goes to AcrescentaDados under the key
        ''' "detailData".
        ''' </summary>
        Public Sub AddRows(detailData As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "detailData", detailData)
        End Sub

        ''' <summary>
        ''' The header is also typed Object and goes under "disciplinaCabecalho", a different key
        ''' from AN10's "cabecalho".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(disciplinaCabecalho As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "disciplinaCabecalho", disciplinaCabecalho)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            ''' <summary>
            ''' Nota has six groups of 16 indexed columns (CPP, CT, DiscNdoCabecalho, FI, FT and
            ''' MAC), 96 in all, plus Averbamentos, Nome and Num_Matricula, giving 99 properties.
            ''' </summary>
            Public Class Nota

                ''' <summary>
                ''' Averbamentos and Num_Matricula are String, unlike the Object columns, so the
                ''' values stored in them are text.
                ''' </summary>
                Public Property Averbamentos As String
                Public Property CPP1 As Object
                Public Property CPP2 As Object
                Public Property CPP3 As Object
                Public Property CPP4 As Object
                Public Property CPP5 As Object
                Public Property CPP6 As Object
                Public Property CPP7 As Object
                Public Property CPP8 As Object
                Public Property CPP9 As Object
                Public Property CPP10 As Object
                Public Property CPP11 As Object
                Public Property CPP12 As Object
                Public Property CPP13 As Object
                Public Property CPP14 As Object
                Public Property CPP15 As Object
                Public Property CPP16 As Object
                Public Property CT1 As Object
                Public Property CT2 As Object
                Public Property CT3 As Object
                Public Property CT4 As Object
                Public Property CT5 As Object
                Public Property CT6 As Object
                Public Property CT7 As Object
                Public Property CT8 As Object
                Public Property CT9 As Object
                Public Property CT10 As Object
                Public Property CT11 As Object
                Public Property CT12 As Object
                Public Property CT13 As Object
                Public Property CT14 As Object
                Public Property CT15 As Object
                Public Property CT16 As Object
                ''' <summary>
                ''' The same DiscNdoCabecalho labels as AN10's Nota; the header instance and the
                ''' data rows share them because they share the type.
                ''' </summary>
                Public Property Disc1doCabecalho As Object
                Public Property Disc2doCabecalho As Object
                Public Property Disc3doCabecalho As Object
                Public Property Disc4doCabecalho As Object
                Public Property Disc5doCabecalho As Object
                Public Property Disc6doCabecalho As Object
                Public Property Disc7doCabecalho As Object
                Public Property Disc8doCabecalho As Object
                Public Property Disc9doCabecalho As Object
                Public Property Disc10doCabecalho As Object
                Public Property Disc11doCabecalho As Object
                Public Property Disc12doCabecalho As Object
                Public Property Disc13doCabecalho As Object
                Public Property Disc14doCabecalho As Object
                Public Property Disc15doCabecalho As Object
                Public Property Disc16doCabecalho As Object
                ''' <summary>
                ''' FI and FT are groups unique to AN11 among AN10 and AN11; copying an AN10 row
                ''' into this type needs every column mapped by hand, since only the Disc labels,
                ''' Averbamentos and Nome share names.
                ''' </summary>
                Public Property FI1 As Object
                Public Property FI2 As Object
                Public Property FI3 As Object
                Public Property FI4 As Object
                Public Property FI5 As Object
                Public Property FI6 As Object
                Public Property FI7 As Object
                Public Property FI8 As Object
                Public Property FI9 As Object
                Public Property FI10 As Object
                Public Property FI11 As Object
                Public Property FI12 As Object
                Public Property FI13 As Object
                Public Property FI14 As Object
                Public Property FI15 As Object
                Public Property FI16 As Object
                Public Property FT1 As Object
                Public Property FT2 As Object
                Public Property FT3 As Object
                Public Property FT4 As Object
                Public Property FT5 As Object
                Public Property FT6 As Object
                Public Property FT7 As Object
                Public Property FT8 As Object
                Public Property FT9 As Object
                Public Property FT10 As Object
                Public Property FT11 As Object
                Public Property FT12 As Object
                Public Property FT13 As Object
                Public Property FT14 As Object
                Public Property FT15 As Object
                Public Property FT16 As Object
                ''' <summary>
                ''' MAC1 to MAC16 share their names with AN11_2021's Nota, but the types are
                ''' distinct, so values must be copied property by property.
                ''' </summary>
                Public Property MAC1 As Object
                Public Property MAC2 As Object
                Public Property MAC3 As Object
                Public Property MAC4 As Object
                Public Property MAC5 As Object
                Public Property MAC6 As Object
                Public Property MAC7 As Object
                Public Property MAC8 As Object
                Public Property MAC9 As Object
                Public Property MAC10 As Object
                Public Property MAC11 As Object
                Public Property MAC12 As Object
                Public Property MAC13 As Object
                Public Property MAC14 As Object
                Public Property MAC15 As Object
                Public Property MAC16 As Object
                ''' <summary>
                ''' Nome stays Object while its neighbour Num_Matricula is String.
                ''' </summary>
                Public Property Nome As Object
                Public Property Num_Matricula As String
            End Class
        End Class
    End Class

End Namespace
