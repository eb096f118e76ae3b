' Layout Relatorios.Alunos.EB031_EX_PautaFinal: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Every member forwards to Conteudo with Me and a literal key equal to its parameter name. The
    ''' constructor and SetCabecalhoDaTabela go through Recebe, while AddSource, AddSubNivelSource
    ''' and AddSubRow go through AcrescentaDados, so each value lands in one of two separate
    ''' channels depending on the method used.
    ''' </summary>
    Public Class EB031_EX_PautaFinal
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB031_EX_PautaFinal"
            DocumentName = "EB031_EX_PautaFinal"
        End Sub

        ''' <summary>
        ''' Me.New() sets Name and DocumentName, then twenty-four arguments are forwarded in
        ''' declaration order, each under its own name. This list has valor14 where EB031 has
        ''' estatistica, adds valor21 after valor20, and has no mostraFaltasPautas, so an argument
        ''' list written for EB031 does not line up here position by position.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, anoLectivoTexto As String, valor3 As Object, valor4 As Object, nomePeriodo As String, valor6 As Object, legendaNotas As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, valor14 As Boolean, valor15 As Boolean, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor20 As String, valor21 As String, alineas As String, observacoes As Object, mostraLogoFSE As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "anoLectivoTexto", anoLectivoTexto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "nomePeriodo", nomePeriodo)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "legendaNotas", legendaNotas)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            ' valor14, valor15, escondeData, escondeDiretor, escondeDT and escondeSecretario are
            ' six consecutive Booleans. A positional call that swaps two of them compiles and
            ' sends the values under the wrong keys.
            Global.Relatorios.Conteudo.Recebe(Me, "valor14", valor14)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            ' valor20, valor21 and alineas are three adjacent Strings, so only the caller checks
            ' their order.
            Global.Relatorios.Conteudo.Recebe(Me, "valor20", valor20)
            Global.Relatorios.Conteudo.Recebe(Me, "valor21", valor21)
            Global.Relatorios.Conteudo.Recebe(Me, "alineas", alineas)
            ' observacoes is typed Object, so any value passes type checking before it reaches
            ' Recebe.
            Global.Relatorios.Conteudo.Recebe(Me, "observacoes", observacoes)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        ''' <summary>
        ''' res is typed Object, so any value reaches AcrescentaDados under "res". Here the main
        ''' source is untyped and the level source is the DataTable, the reverse of EB031.
        ''' </summary>
        Public Sub AddSource(res As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "res", res)
        End Sub

        ''' <summary>
        ''' dtNiveis must be a DataTable or Nothing; it goes to AcrescentaDados under "dtNiveis", a
        ''' key with a lower-case t.
        ''' </summary>
        Public Sub AddSubNivelSource(dtNiveis As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtNiveis", dtNiveis)
        End Sub

        ''' <summary>
        ''' Each call passes one Percentagem to AcrescentaDados under "percentagens".
        ''' </summary>
        Public Sub AddSubRow(percentagens As Global.Relatorios.Alunos.EB031_EX_PautaFinal.Formula.Percentagem)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "percentagens", percentagens)
        End Sub

        ''' <summary>
        ''' The header goes to Recebe under "nota", a different key from the "_Nota" that EB031
        ''' uses.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(nota As Global.Relatorios.Alunos.EB031_EX_PautaFinal.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "nota", nota)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' Holds the header type taken by SetCabecalhoDaTabela and the row type taken by AddSubRow.
        ''' </summary>
        Public Class Formula

            ''' <summary>
            ''' There are sixteen Object header slots, Disc1doCabecalho to Disc16doCabecalho, so a
            ''' seventeenth column has nowhere to go.
            ''' </summary>
            Public Class Nota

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
            End Class

            ''' <summary>
            ''' Four prefixed groups, PN_, PP_, TN_ and TP_, each numbered Disc1 to Disc16, give 4 ×
            ''' 16 = 64 Object properties. Each index shares its number with Disc{n}doCabecalho in
            ''' Nota, but nothing in the code enforces that pairing.
            ''' </summary>
            Public Class Percentagem

                ''' <summary>
                ''' The PN_ group holds properties 1 to 16 of the 64.
                ''' </summary>
                Public Property PN_Disc1 As Object
                Public Property PN_Disc2 As Object
                Public Property PN_Disc3 As Object
                Public Property PN_Disc4 As Object
                Public Property PN_Disc5 As Object
                Public Property PN_Disc6 As Object
                Public Property PN_Disc7 As Object
                Public Property PN_Disc8 As Object
                Public Property PN_Disc9 As Object
                Public Property PN_Disc10 As Object
                Public Property PN_Disc11 As Object
                Public Property PN_Disc12 As Object
                Public Property PN_Disc13 As Object
                Public Property PN_Disc14 As Object
                Public Property PN_Disc15 As Object
                Public Property PN_Disc16 As Object
                ''' <summary>
                ''' The PP_ group holds properties 17 to 32.
                ''' </summary>
                Public Property PP_Disc1 As Object
                Public Property PP_Disc2 As Object
                Public Property PP_Disc3 As Object
                Public Property PP_Disc4 As Object
                Public Property PP_Disc5 As Object
                Public Property PP_Disc6 As Object
                Public Property PP_Disc7 As Object
                Public Property PP_Disc8 As Object
                Public Property PP_Disc9 As Object
                Public Property PP_Disc10 As Object
                Public Property PP_Disc11 As Object
                Public Property PP_Disc12 As Object
                Public Property PP_Disc13 As Object
                Public Property PP_Disc14 As Object
                Public Property PP_Disc15 As Object
                Public Property PP_Disc16 As Object
                ''' <summary>
                ''' The TN_ group holds properties 33 to 48.
                ''' </summary>
                Public Property TN_Disc1 As Object
                Public Property TN_Disc2 As Object
                Public Property TN_Disc3 As Object
                Public Property TN_Disc4 As Object
                Public Property TN_Disc5 As Object
                Public Property TN_Disc6 As Object
                Public Property TN_Disc7 As Object
                Public Property TN_Disc8 As Object
                Public Property TN_Disc9 As Object
                Public Property TN_Disc10 As Object
                Public Property TN_Disc11 As Object
                Public Property TN_Disc12 As Object
                Public Property TN_Disc13 As Object
                Public Property TN_Disc14 As Object
                Public Property TN_Disc15 As Object
                Public Property TN_Disc16 As Object
                ''' <summary>
                ''' The TP_ group holds properties 49 to 64, the last sixteen.
                ''' </summary>
                Public Property TP_Disc1 As Object
                Public Property TP_Disc2 As Object
                Public Property TP_Disc3 As Object
                Public Property TP_Disc4 As Object
                Public Property TP_Disc5 As Object
                Public Property TP_Disc6 As Object
                Public Property TP_Disc7 As Object
                Public Property TP_Disc8 As Object
                Public Property TP_Disc9 As Object
                Public Property TP_Disc10 As Object
                Public Property TP_Disc11 As Object
                Public Property TP_Disc12 As Object
                Public Property TP_Disc13 As Object
                Public Property TP_Disc14 As Object
                Public Property TP_Disc15 As Object
                Public Property TP_Disc16 As Object
            End Class
        End Class
    End Class

End Namespace
