' Layout Relatorios.Alunos.EB031_PautaFrequencia_cAlinea: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Every member forwards to Conteudo with Me and a literal key equal to its parameter name. The
    ''' constructor and SetCabecalhoDaTabela use Recebe, while AddSource, AddSubNivelSource and
    ''' AddSubRow use AcrescentaDados.
    ''' </summary>
    Public Class EB031_PautaFrequencia_cAlinea
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB031_PautaFrequencia_cAlinea"
            DocumentName = "EB031_PautaFrequencia_cAlinea"
        End Sub

        ''' <summary>
        ''' Me.New() sets Name and DocumentName, then twenty-five arguments are forwarded in order.
        ''' estatistica, mostrarCFNaPauta and the four esconde flags form a run of six Booleans, and
        ''' a positional call that swaps two of them compiles and sends values under the wrong keys.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, nomePeriodo As String, valor6 As Object, legenda As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, estatistica As Boolean, mostrarCFNaPauta As Boolean, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor20 As String, _ComSombreado As Boolean, aliineas As String, observacoes As Object, mostraLogoFSE As Boolean, mostraFaltasPautas As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "nomePeriodo", nomePeriodo)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "legenda", legenda)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "estatistica", estatistica)
            ' mostrarCFNaPauta is the fifteenth parameter, where EB031 has valor15. Both are
            ' Boolean, so the position matches but the key is different.
            Global.Relatorios.Conteudo.Recebe(Me, "mostrarCFNaPauta", mostrarCFNaPauta)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor20", valor20)
            ' _ComSombreado sits between two Strings, valor20 and aliineas, and its key keeps the
            ' leading underscore.
            Global.Relatorios.Conteudo.Recebe(Me, "_ComSombreado", _ComSombreado)
            ' The key is the literal "aliineas", matching the parameter as it is spelled.
            Global.Relatorios.Conteudo.Recebe(Me, "aliineas", aliineas)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoes", observacoes)
            ' mostraLogoFSE comes before mostraFaltasPautas here, the reverse of EB031's order.
            ' Both are Boolean, so a call written for one order compiles against the other and
            ' swaps the two flags.
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraFaltasPautas", mostraFaltasPautas)
        End Sub

        ''' <summary>
        ''' The argument must be a DataTable or Nothing; it goes to AcrescentaDados under "ds".
        ''' </summary>
        Public Sub AddSource(ds As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "ds", ds)
        End Sub

        ''' <summary>
        ''' dTNiveis is typed Object, so any value reaches AcrescentaDados under "dTNiveis".
        ''' </summary>
        Public Sub AddSubNivelSource(dTNiveis As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dTNiveis", dTNiveis)
        End Sub

        ''' <summary>
        ''' Each call passes one instance of this class's own Percentagem type to AcrescentaDados
        ''' under "myPer".
        ''' </summary>
        Public Sub AddSubRow(myPer As Global.Relatorios.Alunos.EB031_PautaFrequencia_cAlinea.Formula.Percentagem)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "myPer", myPer)
        End Sub

        ''' <summary>
        ''' The header object goes to Recebe under "myNum", the parameter's own name.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(myNum As Global.Relatorios.Alunos.EB031_PautaFrequencia_cAlinea.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "myNum", myNum)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            ''' <summary>
            ''' There are sixteen Object slots, Disc1doCabecalho to Disc16doCabecalho, so a
            ''' seventeenth column has no property to hold it.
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
