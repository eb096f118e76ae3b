' Layout Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Every member forwards to Conteudo with Me and a literal key matching its parameter name. The
    ''' constructor and SetCabecalhoDaTabela use Recebe, while the three Add methods use
    ''' AcrescentaDados.
    ''' </summary>
    Public Class EB031_ComFaltasTotaisNaPrimeiraColuna
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB031_ComFaltasTotaisNaPrimeiraColuna"
            DocumentName = "EB031_ComFaltasTotaisNaPrimeiraColuna"
        End Sub

        ''' <summary>
        ''' Me.New() sets Name and DocumentName, then the twenty-four arguments are forwarded in
        ''' order. The run of six Booleans from estatistica to escondeDiretor19 can be reordered by
        ''' a positional caller without any compile error, which sends values under the wrong keys,
        ''' so named arguments keep them straight.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, nomepEriodoSemestre As String, valor6 As Object, strLegenda As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, estatistica As Boolean, valor15 As Boolean, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeDiretor19 As Boolean, valor20 As String, alineas As String, obs As Object, mostraFaltasPautas As Boolean, mostraLogoFSE As Boolean)
            Me.New()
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
            ' The nineteenth value goes under the key "escondeDiretor19", whereas EB031 uses
            ' "escondeSecretario" in that position, so code that fills both reports cannot rely on
            ' the same key there.
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor19", escondeDiretor19)
            Global.Relatorios.Conteudo.Recebe(Me, "valor20", valor20)
            Global.Relatorios.Conteudo.Recebe(Me, "alineas", alineas)
            Global.Relatorios.Conteudo.Recebe(Me, "obs", obs)
            ' mostraFaltasPautas and mostraLogoFSE are the last two parameters and both Boolean,
            ' so they too can be swapped silently.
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
        ''' dTNiveis is typed Object, so any value reaches AcrescentaDados under "dTNiveis".
        ''' </summary>
        Public Sub AddSubNivelSource(dTNiveis As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dTNiveis", dTNiveis)
        End Sub

        ''' <summary>
        ''' This takes the class's own Percentagem, not EB031's. Instances of the two types cannot
        ''' be exchanged, even though the method name and the key "_Pct" are the same.
        ''' </summary>
        Public Sub AddSubRow(_Pct As Global.Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna.Formula.Percentagem)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "_Pct", _Pct)
        End Sub

        ''' <summary>
        ''' The header object goes to Recebe under "_Nota". Its Nota type is also distinct from
        ''' EB031.Formula.Nota, although both declare the same sixteen properties.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(_Nota As Global.Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "_Nota", _Nota)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            ''' <summary>
            ''' There are sixteen Object slots, Disc1doCabecalho to Disc16doCabecalho, so a header
            ''' that needs a seventeenth column has no property for it.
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

            Public Class Percentagem
            End Class
        End Class
    End Class

End Namespace
