' Layout Relatorios.Alunos.AN27_2025: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report view set up in stages. Scalar values go in through the constructor, the table heading
    ''' through SetCabecalhoDaTabela and the rows through AddRows. Each is passed to
    ''' Global.Relatorios.Conteudo together with this instance and a string key.
    ''' </summary>
    Public Class AN27_2025
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Gives the report a Name and DocumentName that both equal the class name; the other
        ''' constructor chains here first.
        ''' </summary>
        Public Sub New()
            Name = "AN27_2025"
            DocumentName = "AN27_2025"
        End Sub

        ''' <summary>
        ''' Sixteen values go to Conteudo.Recebe one by one, in parameter order, each under a key
        ''' spelled exactly as its parameter. The keys are string literals, so the compiler does not
        ''' check them against whatever reads them.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As Object, legendasComBreaks As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, escondeDiretor As Boolean, escondeDT As Boolean, valor12 As String, valor13 As String, observacoesRelatorio As Object, valor15 As String, declerou As Boolean)
            ' Runs the parameterless constructor first, so Name and DocumentName are already set
            ' when Recebe is first called with Me.
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            ' valor3, valor4, valor5 and observacoesRelatorio are typed Object, so any value,
            ' Nothing included, reaches Recebe without a compile-time type check.
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "legendasComBreaks", legendasComBreaks)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "valor12", valor12)
            Global.Relatorios.Conteudo.Recebe(Me, "valor13", valor13)
            Global.Relatorios.Conteudo.Recebe(Me, "observacoesRelatorio", observacoesRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            Global.Relatorios.Conteudo.Recebe(Me, "declerou", declerou)
        End Sub

        ''' <summary>
        ''' Hands the whole list to Conteudo.AcrescentaDados under the key "lista", while the
        ''' constructor and SetCabecalhoDaTabela use Recebe. This method does no checking of its
        ''' own, so Nothing or an empty list goes on as given.
        ''' </summary>
        Public Sub AddRows(lista As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN27_2025.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        ''' <summary>
        ''' Passes one Nota object through Recebe under "cabecalhoRelatorio". The heading and each
        ''' row share the Nota type, so the heading object carries every grade member as well.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalhoRelatorio As Global.Relatorios.Alunos.AN27_2025.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoRelatorio", cabecalhoRelatorio)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' Holds only the row type and declares no members of its own.
        ''' </summary>
        Public Class Formula

            ''' <summary>
            ''' One record with 115 properties: Averbamentos, Nome, Num_Matricula and seven groups
            ''' of sixteen numbered slots each. All but Averbamentos are Object and stay Nothing
            ''' until set. For example, a row where only EXA1 and FI1 are assigned still has its
            ''' other 113 properties Nothing.
            ''' </summary>
            Public Class Nota

                ''' <summary>
                ''' The only String member of Nota; it is Nothing until assigned.
                ''' </summary>
                Public Property Averbamentos As String
                ''' <summary>
                ''' First of sixteen slots numbered 1 to 16. The number in each name is the only
                ''' link between slots of different groups; nothing in the class ties
                ''' Disc3doCabecalho to EXA3.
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
                ''' EXA1 to EXA16: sixteen Object slots, numbered like the groups around them.
                ''' </summary>
                Public Property EXA1 As Object
                Public Property EXA2 As Object
                Public Property EXA3 As Object
                Public Property EXA4 As Object
                Public Property EXA5 As Object
                Public Property EXA6 As Object
                Public Property EXA7 As Object
                Public Property EXA8 As Object
                Public Property EXA9 As Object
                Public Property EXA10 As Object
                Public Property EXA11 As Object
                Public Property EXA12 As Object
                Public Property EXA13 As Object
                Public Property EXA14 As Object
                Public Property EXA15 As Object
                Public Property EXA16 As Object
                ''' <summary>
                ''' EXAR1 to EXAR16: sixteen more Object slots.
                ''' </summary>
                Public Property EXAR1 As Object
                Public Property EXAR2 As Object
                Public Property EXAR3 As Object
                Public Property EXAR4 As Object
                Public Property EXAR5 As Object
                Public Property EXAR6 As Object
                Public Property EXAR7 As Object
                Public Property EXAR8 As Object
                Public Property EXAR9 As Object
                Public Property EXAR10 As Object
                Public Property EXAR11 As Object
                Public Property EXAR12 As Object
                Public Property EXAR13 As Object
                Public Property EXAR14 As Object
                Public Property EXAR15 As Object
                Public Property EXAR16 As Object
                ''' <summary>
                ''' FI1 to FI16: sixteen more Object slots.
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
                ''' <summary>
                ''' FT1 to FT16: sixteen more Object slots.
                ''' </summary>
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
                ''' MF1 to MF16: sixteen more Object slots.
                ''' </summary>
                Public Property MF1 As Object
                Public Property MF2 As Object
                Public Property MF3 As Object
                Public Property MF4 As Object
                Public Property MF5 As Object
                Public Property MF6 As Object
                Public Property MF7 As Object
                Public Property MF8 As Object
                Public Property MF9 As Object
                Public Property MF10 As Object
                Public Property MF11 As Object
                Public Property MF12 As Object
                Public Property MF13 As Object
                Public Property MF14 As Object
                Public Property MF15 As Object
                Public Property MF16 As Object
                ''' <summary>
                ''' MFD1 to MFD16, the last numbered group.
                ''' </summary>
                Public Property MFD1 As Object
                Public Property MFD2 As Object
                Public Property MFD3 As Object
                Public Property MFD4 As Object
                Public Property MFD5 As Object
                Public Property MFD6 As Object
                Public Property MFD7 As Object
                Public Property MFD8 As Object
                Public Property MFD9 As Object
                Public Property MFD10 As Object
                Public Property MFD11 As Object
                Public Property MFD12 As Object
                Public Property MFD13 As Object
                Public Property MFD14 As Object
                Public Property MFD15 As Object
                Public Property MFD16 As Object
                ''' <summary>
                ''' Nome and Num_Matricula close the record; both are Object, so either may hold a
                ''' number, text or Nothing.
                ''' </summary>
                Public Property Nome As Object
                Public Property Num_Matricula As Object
            End Class
        End Class
    End Class

End Namespace
