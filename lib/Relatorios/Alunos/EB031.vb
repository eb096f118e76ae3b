' Layout Relatorios.Alunos.EB031: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Every member forwards to Conteudo with Me and a literal key equal to its parameter name. The
    ''' constructor and SetCabecalhoDaTabela use Recebe, while AddSource, AddSubNivelSource and
    ''' AddSubRow use AcrescentaDados.
    ''' </summary>
    Public Class EB031
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB031"
            DocumentName = "EB031"
        End Sub

        ''' <summary>
        ''' Me.New() first sets Name and DocumentName, then all twenty-four positional arguments are
        ''' forwarded one by one in declaration order. estatistica, valor15, escondeData,
        ''' escondeDiretor, escondeDT and escondeSecretario form a run of six Booleans. Swapping two
        ''' of them in a positional call compiles and sends each value under the other's key, so
        ''' named arguments are the way to keep them straight.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, nomepEriodoSemestre As String, valor6 As Object, strLegenda As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, estatistica As Boolean, valor15 As Boolean, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor20 As String, alineas As String, obs As Object, mostraFaltasPautas As Boolean, mostraLogoFSE As Boolean)
            Me.New()
            ' The keys are string literals, not NameOf, so a typo here or a renamed parameter
            ' changes the key without any compile error.
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "nomepEriodoSemestre", nomepEriodoSemestre)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "strLegenda", strLegenda)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "estatistica", estatistica)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            ' valor20 and alineas are adjacent String parameters, so they are another pair a
            ' caller can swap without a compile error.
            Global.Relatorios.Conteudo.Recebe(Me, "valor20", valor20)
            Global.Relatorios.Conteudo.Recebe(Me, "alineas", alineas)
            ' obs is the only Object among the trailing parameters, so any value passes type
            ' checking here.
            Global.Relatorios.Conteudo.Recebe(Me, "obs", obs)
            ' mostraFaltasPautas and mostraLogoFSE close the list as two adjacent Booleans, so
            ' their order is checked only by the caller.
            Global.Relatorios.Conteudo.Recebe(Me, "mostraFaltasPautas", mostraFaltasPautas)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        ''' <summary>
        ''' The argument must be a DataTable or Nothing; it goes to AcrescentaDados under
        ''' "datasource".
        ''' </summary>
        Public Sub AddSource(datasource As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "datasource", datasource)
        End Sub

        ''' <summary>
        ''' dTNiveis is typed Object, unlike datasource, so the compiler accepts any value before it
        ''' reaches AcrescentaDados.
        ''' </summary>
        Public Sub AddSubNivelSource(dTNiveis As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dTNiveis", dTNiveis)
        End Sub

        ''' <summary>
        ''' Each call passes one Percentagem to AcrescentaDados under "_Pct"; the leading underscore
        ''' is part of the key.
        ''' </summary>
        Public Sub AddSubRow(_Pct As Global.Relatorios.Alunos.EB031.Formula.Percentagem)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "_Pct", _Pct)
        End Sub

        ''' <summary>
        ''' The header object goes to Recebe under "_Nota". Its type fixes the header at sixteen
        ''' columns.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(_Nota As Global.Relatorios.Alunos.EB031.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "_Nota", _Nota)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' Holds the header type taken by SetCabecalhoDaTabela and the row type taken by AddSubRow.
        ''' </summary>
        Public Class Formula

            Public Class Nivel
            End Class

            ''' <summary>
            ''' There are sixteen header slots, Disc1doCabecalho to Disc16doCabecalho, all typed
            ''' Object, so a seventeenth column has nowhere to go.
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
            ''' Four prefixed groups, PN_, PP_, TN_ and TP_, each run from Disc1 to Disc16, giving 4
            ''' × 16 = 64 Object properties. Index n in each group carries the same number as
            ''' Disc{n}doCabecalho in Nota, though nothing in the code links them.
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
