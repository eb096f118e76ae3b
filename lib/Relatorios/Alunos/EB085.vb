' Layout Relatorios.Alunos.EB085: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report configured at construction with a Construtor, two flags and a title. Rows then arrive
    ''' through AddSource, and the day header through SetCabecalhoDaTabela.
    ''' </summary>
    Public Class EB085
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB085"
            DocumentName = "EB085"
        End Sub

        ''' <summary>
        ''' All four arguments are required by this overload. Once the names are set, each is passed
        ''' to Recebe in the listed order, under a key equal to its parameter name.
        ''' </summary>
        Public Sub New(oConstrutor As Global.Relatorios.Alunos.EB085.Construtor, isCeis As Boolean, txtTitulo As String, comSabado As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "oConstrutor", oConstrutor)
            Global.Relatorios.Conteudo.Recebe(Me, "isCeis", isCeis)
            Global.Relatorios.Conteudo.Recebe(Me, "txtTitulo", txtTitulo)
            Global.Relatorios.Conteudo.Recebe(Me, "comSabado", comSabado)
        End Sub

        ''' <summary>
        ''' The parameter is Object, so nothing checks that it holds Formula rows. It goes to
        ''' AcrescentaDados under "list".
        ''' </summary>
        Public Sub AddSource(list As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "list", list)
        End Sub

        ''' <summary>
        ''' The header instance goes to Recebe under "cabecalhoDias", a key distinct from the four
        ''' constructor keys.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalhoDias As Global.Relatorios.Alunos.EB085.CabecalhoDias)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoDias", cabecalhoDias)
        End Sub

        ''' <summary>
        ''' Sixteen Object slots, Dia1 to Dia16. Unset slots stay Nothing.
        ''' </summary>
        Public Class CabecalhoDias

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
        End Class

        ''' <summary>
        ''' Four String properties. Any left unset stay Nothing.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' Properties are declared in alphabetical order, not day order. The twenty-three day
        ''' values run from PrimeiroDia to VigesimoTerceiroDia; all are Double and stay 0 when
        ''' unset.
        ''' </summary>
        Public Class Formula

            Public Property DecimoDia As Double
            Public Property DecimoNonoDia As Double
            Public Property DecimoOitavoDia As Double
            Public Property DecimoPrimeiroDia As Double
            Public Property DecimoQuartoDia As Double
            Public Property DecimoQuintoDia As Double
            Public Property DecimoSegundoDia As Double
            Public Property DecimoSetimoDia As Double
            Public Property DecimoSextoDia As Double
            Public Property DecimoTerceiroDia As Double
            Public Property NonoDia As Double
            ''' <summary>
            ''' NumeroProcesso and Processo are both Object, unlike the Double day values, so they
            ''' accept any value, including Nothing.
            ''' </summary>
            Public Property NumeroProcesso As Object
            Public Property OitavoDia As Double
            Public Property PrimeiroDia As Double
            Public Property Processo As Object
            Public Property QuartoDia As Double
            Public Property QuintoDia As Double
            Public Property SegundoDia As Double
            Public Property SetimoDia As Double
            Public Property SextoDia As Double
            Public Property TerceiroDia As Double
            Public Property VigesimoDia As Double
            Public Property VigesimoPrimeiroDia As Double
            Public Property VigesimoSegundoDia As Double
            Public Property VigesimoTerceiroDia As Double
        End Class
    End Class

End Namespace
