' Layout Relatorios.Alunos.AN10: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' AN10 nests its row type, Formula.Nota, inside the report class; data arrives by three
    ''' routes: scalar values through the constructor, one header Nota through SetCabecalhoDaTabela,
    ''' and row lists through AddRows.
    ''' </summary>
    Public Class AN10
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN10"
            DocumentName = "AN10"
        End Sub

        ''' <summary>
        ''' Me.New() runs first, then each of the 22 arguments goes to Recebe in parameter order
        ''' under a literal key equal to its name; several adjacent parameters share a type (the
        ''' four esconde flags are all Boolean), so swapped positional arguments still compile, and
        ''' named arguments avoid that.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As String, valor6 As Object, valor7 As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, _ComSombreado As Boolean, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor19 As String, valor20 As String, observacoes As Object, valor22 As String)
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
            ' _ComSombreado exists only in AN10; its key keeps the leading underscore, so it must
            ' be written "_ComSombreado" wherever the key is matched.
            Global.Relatorios.Conteudo.Recebe(Me, "_ComSombreado", _ComSombreado)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor19", valor19)
            Global.Relatorios.Conteudo.Recebe(Me, "valor20", valor20)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoes", observacoes)
            Global.Relatorios.Conteudo.Recebe(Me, "valor22", valor22)
        End Sub

        ''' <summary>
        ''' Rows go to AcrescentaDados, not Recebe, under the key "rows"; the parameter is typed
        ''' List(Of Formula.Nota), so the compiler rejects lists of any other row type.
        ''' </summary>
        Public Sub AddRows(rows As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN10.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "rows", rows)
        End Sub

        ''' <summary>
        ''' The header is a Nota, the same type as the rows, so it carries grade columns as well as
        ''' the DiscNdoCabecalho labels; it goes to Recebe under the key "cabecalho".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalho As Global.Relatorios.Alunos.AN10.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' Formula only wraps the Nota type and has no members of its own.
        ''' </summary>
        Public Class Formula

            ''' <summary>
            ''' Nota has four groups of 16 indexed columns (CAP, CF, CPE and DiscNdoCabecalho), 64
            ''' in all, plus Averbamentos, Nome and Num_Matricula; nothing links CAP3 to
            ''' Disc3doCabecalho except the shared number 3.
            ''' </summary>
            Public Class Nota

                ''' <summary>
                ''' Averbamentos is Object here, whereas in AN11 and AN11_2021 it is String.
                ''' </summary>
                Public Property Averbamentos As Object
                Public Property CAP1 As Object
                Public Property CAP2 As Object
                Public Property CAP3 As Object
                Public Property CAP4 As Object
                Public Property CAP5 As Object
                Public Property CAP6 As Object
                Public Property CAP7 As Object
                Public Property CAP8 As Object
                Public Property CAP9 As Object
                Public Property CAP10 As Object
                Public Property CAP11 As Object
                Public Property CAP12 As Object
                Public Property CAP13 As Object
                Public Property CAP14 As Object
                Public Property CAP15 As Object
                Public Property CAP16 As Object
                Public Property CF1 As Object
                Public Property CF2 As Object
                Public Property CF3 As Object
                Public Property CF4 As Object
                Public Property CF5 As Object
                Public Property CF6 As Object
                Public Property CF7 As Object
                Public Property CF8 As Object
                Public Property CF9 As Object
                Public Property CF10 As Object
                Public Property CF11 As Object
                Public Property CF12 As Object
                Public Property CF13 As Object
                Public Property CF14 As Object
                Public Property CF15 As Object
                Public Property CF16 As Object
                Public Property CPE1 As Object
                Public Property CPE2 As Object
                Public Property CPE3 As Object
                Public Property CPE4 As Object
                Public Property CPE5 As Object
                Public Property CPE6 As Object
                Public Property CPE7 As Object
                Public Property CPE8 As Object
                Public Property CPE9 As Object
                Public Property CPE10 As Object
                Public Property CPE11 As Object
                Public Property CPE12 As Object
                Public Property CPE13 As Object
                Public Property CPE14 As Object
                Public Property CPE15 As Object
                Public Property CPE16 As Object
                ''' <summary>
                ''' DiscNdoCabecalho holds the labels for index N; because header and rows share
                ''' this type, data rows also carry these 16 properties, normally left unset.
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
                ''' Nome and Num_Matricula are both Object here; in AN11 Num_Matricula is String.
                ''' </summary>
                Public Property Nome As Object
                Public Property Num_Matricula As Object
            End Class
        End Class
    End Class

End Namespace
