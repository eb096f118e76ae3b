' Layout Relatorios.Alunos.EB088: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report configured with a Construtor, then fed rows through AddSource and a day header
    ''' through SetCabecalhoDaTabela.
    ''' </summary>
    Public Class EB088
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB088"
            DocumentName = "EB088"
        End Sub

        ''' <summary>
        ''' Chains to set the names, then passes the Construtor to Recebe under "construtor".
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.EB088.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' The parameter is Object, so the compiler does not enforce the row type. It is passed to
        ''' AcrescentaDados under "formulas".
        ''' </summary>
        Public Sub AddSource(formulas As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        ''' <summary>
        ''' The header goes to Recebe under "cabecalho".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalho As Global.Relatorios.Alunos.EB088.CabecalhoMes)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        ''' <summary>
        ''' Twenty-three Object slots, Dia1 to Dia23, the same count as the day values in Formula.
        ''' </summary>
        Public Class CabecalhoMes

            Public Property Dia1 As Object
            Public Property Dia2 As Object
            Public Property Dia3 As Object
            Public Property Dia4 As Object
            Public Property Dia5 As Object
            Public Property Dia6 As Object
            Public Property Dia7 As Object
            Public Property Dia8 As Object
            Public Property Dia9 As Object
            Public Property Dia10 As Object
            Public Property Dia11 As Object
            Public Property Dia12 As Object
            Public Property Dia13 As Object
            Public Property Dia14 As Object
            Public Property Dia15 As Object
            Public Property Dia16 As Object
            Public Property Dia17 As Object
            Public Property Dia18 As Object
            Public Property Dia19 As Object
            Public Property Dia20 As Object
            Public Property Dia21 As Object
            Public Property Dia22 As Object
            Public Property Dia23 As Object
        End Class

        ''' <summary>
        ''' MostraImagemRodape is Object, not Boolean, so it accepts any value and stays Nothing
        ''' when unset.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
            Public Property MostraImagemRodape As Object
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' Here the properties are declared in day order. Processo and NumeroProcesso are Integer
        ''' rather than Object, so both default to 0 and cannot hold Nothing.
        ''' </summary>
        Public Class Formula

            Public Property Processo As Integer
            Public Property NumeroProcesso As Integer
            Public Property Nome As String
            Public Property PrimeiroDia As Double
            Public Property SegundoDia As Double
            Public Property TerceiroDia As Double
            Public Property QuartoDia As Double
            Public Property QuintoDia As Double
            Public Property SextoDia As Double
            Public Property SetimoDia As Double
            Public Property OitavoDia As Double
            Public Property NonoDia As Double
            Public Property DecimoDia As Double
            Public Property DecimoPrimeiroDia As Double
            Public Property DecimoSegundoDia As Double
            Public Property DecimoTerceiroDia As Double
            Public Property DecimoQuartoDia As Double
            Public Property DecimoQuintoDia As Double
            Public Property DecimoSextoDia As Double
            Public Property DecimoSetimoDia As Double
            Public Property DecimoOitavoDia As Double
            Public Property DecimoNonoDia As Double
            Public Property VigesimoDia As Double
            Public Property VigesimoPrimeiroDia As Double
            Public Property VigesimoSegundoDia As Double
            Public Property VigesimoTerceiroDia As Double
            ''' <summary>
            ''' Total is a plain property and nothing here sums the day values. A row with
            ''' PrimeiroDia 1 and SegundoDia 2 keeps Total at 0 unless the caller sets it.
            ''' </summary>
            Public Property Total As Double
        End Class
    End Class

End Namespace
