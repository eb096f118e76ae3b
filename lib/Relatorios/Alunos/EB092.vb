' Layout family Relatorios.Alunos.EB092: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB092

    ''' <summary>
    ''' Seven Object slots, Mes1 to Mes7, with the same names as the seven Double value columns of
    ''' Formula.
    ''' </summary>
    Public Class Cabecalho

        Public Property Mes1 As Object
        Public Property Mes2 As Object
        Public Property Mes3 As Object
        Public Property Mes4 As Object
        Public Property Mes5 As Object
        Public Property Mes6 As Object
        Public Property Mes7 As Object
    End Class

    ''' <summary>
    ''' ImagemRodape and MesXaMesY are Object and accept any value. The String properties stay
    ''' Nothing when unset.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
        Public Property ImagemRodape As Object
        Public Property MesXaMesY As Object
        Public Property Turma As String
    End Class

    ''' <summary>
    ''' Total is not summed from Mes1 to Mes7 here. With Mes1 at 4 and Mes2 at 6, Total stays 0
    ''' until the caller assigns it.
    ''' </summary>
    Public Class Formula

        Public Property Numero As Integer
        Public Property Nome As String
        Public Property Mes1 As Double
        Public Property Mes2 As Double
        Public Property Mes3 As Double
        Public Property Mes4 As Double
        Public Property Mes5 As Double
        Public Property Mes6 As Double
        Public Property Mes7 As Double
        Public Property Total As Double
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Name and DocumentName become "EB092", the namespace name, not the class name Relatorio.
        ''' </summary>
        Public Sub New()
            Name = "EB092"
            DocumentName = "EB092"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB092.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' The parameter is Object and is passed to AcrescentaDados under "formulas" without any
        ''' type check.
        ''' </summary>
        Public Sub AddSource(formulas As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' VB names are case-insensitive, so callers may write SetCabecalhoDaTabela as with the
        ''' other reports. The header goes to Recebe under "cabecalho".
        ''' </summary>
        Public Sub setCabecalhoDaTabela(cabecalho As Global.Relatorios.Alunos.EB092.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub
    End Class

End Namespace
