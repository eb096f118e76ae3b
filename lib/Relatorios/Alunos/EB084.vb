' Layout family Relatorios.Alunos.EB084: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB084

    ''' <summary>
    ''' Holds the values passed to the report's constructor. TempoHora is only declared inside this
    ''' class, so a Formula instance holds no TempoHora, and the header must be passed separately
    ''' through SetCabecalhoDaTabela.
    ''' </summary>
    Public Class Formula

        Public Property AnoLetivo As String
        Public Property DataDeXaY As String
        ''' <summary>
        ''' ImagemRodape and NomeTurma are Object, so any value or Nothing is accepted.
        ''' </summary>
        Public Property ImagemRodape As Object
        Public Property NomeTurma As Object

        ''' <summary>
        ''' Sixteen Object slots, Disc1 to Disc16. Unset slots stay Nothing.
        ''' </summary>
        Public Class TempoHora

            Public Property Disc1 As Object
            Public Property Disc2 As Object
            Public Property Disc3 As Object
            Public Property Disc4 As Object
            Public Property Disc5 As Object
            Public Property Disc6 As Object
            Public Property Disc7 As Object
            Public Property Disc8 As Object
            Public Property Disc9 As Object
            Public Property Disc10 As Object
            Public Property Disc11 As Object
            Public Property Disc12 As Object
            Public Property Disc13 As Object
            Public Property Disc14 As Object
            Public Property Disc15 As Object
            Public Property Disc16 As Object
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Name and DocumentName become "EB084", the namespace name, not the class name Relatorio.
        ''' </summary>
        Public Sub New()
            Name = "EB084"
            DocumentName = "EB084"
        End Sub

        ''' <summary>
        ''' After the names are set, the Formula goes to Recebe under "perFormula".
        ''' </summary>
        Public Sub New(perFormula As Global.Relatorios.Alunos.EB084.Formula)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "perFormula", perFormula)
        End Sub

        ''' <summary>
        ''' The DataTable goes to AcrescentaDados under "dt", apart from the constructor value and
        ''' the header.
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        Public Sub SetCabecalhoDaTabela(cabecalho As Global.Relatorios.Alunos.EB084.Formula.TempoHora)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
