' Layout Relatorios.Alunos.AN27: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' The report class also nests its row type, Formula.Nota. AN27CR types its rows and header
    ''' with this same Nota, so any change to Nota reaches both layouts.
    ''' </summary>
    Public Class AN27
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Both names are set to "AN27". The long constructor chains here first.
        ''' </summary>
        Public Sub New()
            Name = "AN27"
            DocumentName = "AN27"
        End Sub

        ''' <summary>
        ''' Each of the 17 parameters goes to Conteudo.Recebe under a key equal to its parameter
        ''' name, in parameter order. Several adjacent parameters share a type, such as dT,
        ''' tituloDocente and nomeOrgaoGestao, or valor12, valor13, obs and valor15. Swapping
        ''' positional arguments among them therefore compiles and sends values under the wrong
        ''' keys; named arguments keep them apart.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As Object, legenda_tipo_altas As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, escondeDiretor As Boolean, escondeDT As Boolean, valor12 As String, valor13 As String, obs As String, valor15 As String, cpe_header As String, isExame As Boolean)
            ' Runs the parameterless constructor so Name and DocumentName are set before any value
            ' is handed over.
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            ' valor3 to valor5 are Object, so any value passes through to Recebe unchecked.
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "legenda_tipo_altas", legenda_tipo_altas)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            ' escondeDiretor and escondeDT are Booleans at positions 10 and 11, the same positions
            ' they hold in AN27CR and AN27_2021.
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "valor12", valor12)
            Global.Relatorios.Conteudo.Recebe(Me, "valor13", valor13)
            Global.Relatorios.Conteudo.Recebe(Me, "obs", obs)
            Global.Relatorios.Conteudo.Recebe(Me, "valor15", valor15)
            ' Positions 16 and 17 differ between layouts. AN27 has cpe_header and isExame there,
            ' AN27CR has colocarCPE and the Object fazerSubstituicaoDaOpcao, and AN27_2021 has
            ' only 16 parameters, ending in a Boolean.
            Global.Relatorios.Conteudo.Recebe(Me, "cpe_header", cpe_header)
            Global.Relatorios.Conteudo.Recebe(Me, "isExame", isExame)
        End Sub

        ''' <summary>
        ''' Rows go through Conteudo.AcrescentaDados under the key "lista", whereas every other
        ''' member here uses Recebe.
        ''' </summary>
        Public Sub AddRows(lista As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN27.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        ''' <summary>
        ''' The header is a single instance of the same Nota type used for each row. It is handed to
        ''' Recebe under the key "cabecalhoRelatorio".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalhoRelatorio As Global.Relatorios.Alunos.AN27.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoRelatorio", cabecalhoRelatorio)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' Has no members of its own and only holds Nota, which callers name as AN27.Formula.Nota.
        ''' </summary>
        Public Class Formula

            ''' <summary>
            ''' Holds 147 properties. CAP, CF, CPE, CPP, CR, Disc{n}doCabecalho, FI, FT and MAC each
            ''' run 1 to 16, which is 9 × 16 = 144, plus Averbamentos, Nome and Num_Matricula.
            ''' Sixteen is the highest number in every group.
            ''' </summary>
            Public Class Nota

                ''' <summary>
                ''' Averbamentos, Nome and Num_Matricula are the only String properties; the other
                ''' 144 are Object.
                ''' </summary>
                Public Property Averbamentos As String
                ''' <summary>
                ''' CAP1 to CAP16 have no Negativa companions. This differs from
                ''' AN26A.Formula.Avaliacao, whose CAP1 to CAP4 each carry a flag.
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
                Public Property CR1 As Object
                Public Property CR2 As Object
                Public Property CR3 As Object
                Public Property CR4 As Object
                Public Property CR5 As Object
                Public Property CR6 As Object
                Public Property CR7 As Object
                Public Property CR8 As Object
                Public Property CR9 As Object
                Public Property CR10 As Object
                Public Property CR11 As Object
                Public Property CR12 As Object
                Public Property CR13 As Object
                Public Property CR14 As Object
                Public Property CR15 As Object
                Public Property CR16 As Object
                ''' <summary>
                ''' Disc is the only numbered group whose names end in doCabecalho. Nothing in the
                ''' class stops these fields being set on row instances as well as on the header
                ''' instance.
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
                ''' FI1 to FI16 and FT1 to FT16 are Object like the other numbered groups, so counts
                ''' or text are accepted alike.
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
                ''' MAC1 to MAC16 complete the nine numbered groups, each running 1 to 16.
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
                ''' Nome and Num_Matricula are plain Strings and read Nothing when unset.
                ''' </summary>
                Public Property Nome As String
                Public Property Num_Matricula As String
            End Class
        End Class
    End Class

End Namespace
