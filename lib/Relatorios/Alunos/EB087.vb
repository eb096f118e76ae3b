' Layout Relatorios.Alunos.EB087: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB087
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB087"
            DocumentName = "EB087"
        End Sub

        ''' <summary>
        ''' After the names are set, the Construtor goes to Recebe under "construtor".
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.EB087.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' The parameter is Object, so nothing checks that it holds Formula rows. It goes to
        ''' AcrescentaDados under "formulas".
        ''' </summary>
        Public Sub AddSource(formulas As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        ''' <summary>
        ''' The header instance goes to Recebe under "cabecalho".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalho As Global.Relatorios.Alunos.EB087.CabecalhoMes)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        ''' <summary>
        ''' Holds a single Object slot, setm, the same name as the first value column of Formula.
        ''' </summary>
        Public Class CabecalhoMes

            Public Property setm As Object
        End Class

        ''' <summary>
        ''' isCEF is the only Boolean and stays False unless set.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property isCEF As Boolean
            Public Property Turma As String
        End Class

        ''' <summary>One student's row: the columns of ImpressoesService.ImprimirMapa087.</summary>
        Public Class Formula
            ''' <summary>
            ''' The twelve Double columns run in declared order from setm through jul, followed by
            ''' Total. Total is a plain property and is not summed here: with setm 2 and out 3 it
            ''' stays 0 until the caller assigns 5 or any other value.
            ''' </summary>
            Public Property Numero As Integer
            Public Property Nome As String
            Public Property setm As Double
            Public Property out As Double
            Public Property nov As Double
            Public Property dez As Double
            Public Property jan As Double
            Public Property fev As Double
            Public Property mar As Double
            Public Property abr As Double
            Public Property mai As Double
            Public Property jun As Double
            Public Property jul As Double
            Public Property Total As Double
        End Class
    End Class

End Namespace
