' Layout Relatorios.Alunos.AN15F: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report fed in three parts through Global.Relatorios.Conteudo, in the same way as AN15. The
    ''' constructor passes 22 scalar values, SetCabecalhoDaTabela passes one header Nota, and
    ''' AddRows appends a typed row list. Its Nota also has seven numbered families, but CF and CPE
    ''' take the place of AN15's FI and FT.
    ''' </summary>
    Public Class AN15F
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN15F"
            DocumentName = "AN15F"
        End Sub

        ''' <summary>
        ''' Me.New() runs first, so Name and DocumentName are set before Me reaches Recebe. The 22
        ''' arguments are then forwarded in parameter order, each under a key spelled like its
        ''' parameter. Here the fifth key is "valor5", where AN15 uses "_NTrimestre", and the
        ''' observations key is "observacoes", where AN15 uses "obs_".
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As String, valor6 As Object, valor7 As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor18 As String, valor19 As String, observacoes As String, valor21 As String, valor22 As Object)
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
            ' The four esconde values are the only Boolean parameters. Each is passed under its
            ' own key, so they can be set independently of one another.
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor18", valor18)
            Global.Relatorios.Conteudo.Recebe(Me, "valor19", valor19)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoes", observacoes)
            Global.Relatorios.Conteudo.Recebe(Me, "valor21", valor21)
            ' valor22 is the argument AN15 does not have. It is typed Object and passed last.
            Global.Relatorios.Conteudo.Recebe(Me, "valor22", valor22)
        End Sub

        ''' <summary>
        ''' The rows go to AcrescentaDados under the key "lNotas", while AN15 uses "listN4" for its
        ''' row list. The key strings belong to each report and are not shared between them. The
        ''' typed parameter makes the compiler reject a list of AN15's Nota.
        ''' </summary>
        Public Sub AddRows(lNotas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN15F.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lNotas", lNotas)
        End Sub

        ''' <summary>
        ''' The header is one Nota of the same type as the rows, passed with Recebe under the key
        ''' "nota".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(nota As Global.Relatorios.Alunos.AN15F.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "nota", nota)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            ''' <summary>
            ''' Each Nota carries seven numbered families of sixteen Object properties: CAP, CF,
            ''' CPE, CPP, CT, DiscNdoCabecalho and MAC. It also has Averbamentos, Nome and
            ''' Num_Matricula. One index picks the same position in every family; for example, index
            ''' 7 gives CAP7, CF7, CPE7, CPP7, CT7, Disc7doCabecalho and MAC7.
            ''' </summary>
            Public Class Nota

                ''' <summary>
                ''' Averbamentos and Nome are the only String members of this class. Both read
                ''' Nothing until set.
                ''' </summary>
                Public Property Averbamentos As String
                ''' <summary>
                ''' CAP1 to CAP16 are typed Object, so any value or Nothing fits, and an unset slot
                ''' reads Nothing.
                ''' </summary>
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
                ''' <summary>
                ''' CF1 to CF16 appear in this class and not in AN15's Nota. Values built for one
                ''' report cannot be assigned to the other's Nota type.
                ''' </summary>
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
                ''' <summary>
                ''' CPE1 to CPE16 are the second family found only here. They keep the 1 to 16
                ''' numbering.
                ''' </summary>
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
                ''' CPP1 to CPP16 share their names with AN15's Nota, but they belong to a different
                ''' class.
                ''' </summary>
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
                ''' <summary>
                ''' CT1 to CT16 follow the same numbering and Object typing.
                ''' </summary>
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
                ''' The header Nota and the row Notas share this type, so both carry these sixteen
                ''' Disc members along with every other family.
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
                ''' MAC1 to MAC16 close the numbered families. Every family here has sixteen
                ''' members, so code that fills them by index can loop k from 1 to 16.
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
                Public Property Nome As String
                ''' <summary>
                ''' Num_Matricula is Integer, so an unset value reads 0 rather than Nothing. A row
                ''' left unset cannot be told apart from one set to 0.
                ''' </summary>
                Public Property Num_Matricula As Integer
            End Class
        End Class
    End Class

End Namespace
