' Layout Relatorios.Alunos.EB031_PautaEquivalenciaFrequencia: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Every member forwards to Conteudo with Me and a literal key equal to its parameter name. The
    ''' constructor and SetCabecalhoDaTabela use Recebe, and AddSource, the only Add method here,
    ''' uses AcrescentaDados.
    ''' </summary>
    Public Class EB031_PautaEquivalenciaFrequencia
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB031_PautaEquivalenciaFrequencia"
            DocumentName = "EB031_PautaEquivalenciaFrequencia"
        End Sub

        ''' <summary>
        ''' Me.New() sets Name and DocumentName, then seventeen arguments are forwarded in order.
        ''' All are String except valor11, valor12, valor14 and mostraLogoFSE, which are Boolean.
        ''' The first ten are all String, so a shifted or swapped argument among them still compiles
        ''' and sends text under the wrong key.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, anoLectivoTexto As String, anoTurma As String, escola As String, valor5 As String, valor6 As String, turma As String, legenda As String, nomeOrgaoGestao As String, orgaoGestao As String, valor11 As Boolean, valor12 As Boolean, valor13 As String, valor14 As Boolean, valor15 As String, valor16 As String, mostraLogoFSE As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "anoLectivoTexto", anoLectivoTexto)
            Global.Relatorios.Conteudo.Recebe(Me, "anoTurma", anoTurma)
            Global.Relatorios.Conteudo.Recebe(Me, "escola", escola)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "turma", turma)
            Global.Relatorios.Conteudo.Recebe(Me, "legenda", legenda)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            ' valor11 and valor12 are adjacent Booleans, so swapping them compiles and sends each
            ' under the other's key.
            Global.Relatorios.Conteudo.Recebe(Me, "valor11", valor11)
            Global.Relatorios.Conteudo.Recebe(Me, "valor12", valor12)
            ' valor13 is a String placed between the Booleans valor12 and valor14, so it breaks up
            ' the run of flags.
            Global.Relatorios.Conteudo.Recebe(Me, "valor13", valor13)
            Global.Relatorios.Conteudo.Recebe(Me, "valor14", valor14)
            ' valor15 and valor16 are adjacent Strings and can be swapped just as easily.
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "valor16", valor16)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        ''' <summary>
        ''' The argument must be a DataTable or Nothing; it goes to AcrescentaDados under "dt".
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        ''' <summary>
        ''' The header object goes to Recebe under "oCabecalho".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(oCabecalho As Global.Relatorios.Alunos.EB031_PautaEquivalenciaFrequencia.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "oCabecalho", oCabecalho)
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
        End Class
    End Class

End Namespace
