' Layout family Relatorios.Alunos.EB074: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB074

    ''' <summary>
    ''' The names concelho and freguesia are lower-case as they stand. concelho is a separate field
    ''' from ConcelhoEscola. NumProcesso is Integer and reads 0 when unset, and the Object fields
    ''' accept any value.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivoConclusao As String
        Public Property CargoServicosAdmin As String
        Public Property ChefeSA As String
        Public Property Ciclo As String
        Public Property ComAproveitamento As String
        Public Property concelho As Object
        Public Property ConcelhoEscola As String
        Public Property Concluiu_Frequenta As String
        Public Property DataNascimento As String
        Public Property Escola As String
        Public Property Estrangeiro As Object
        Public Property freguesia As String
        Public Property IncluirRegistosParticipacao As Object
        Public Property Mencao As String
        Public Property Naturalidade As Object
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumDocID As String
        Public Property NumProcesso As Integer
        Public Property TipoDocID As Object
    End Class

    ''' <summary>
    ''' Element type of the list that SetFormula passes on under "lstRegistoEscola".
    ''' </summary>
    Public Class RegistoParticipacao
    End Class

    ''' <summary>
    ''' Report class for the EB074 layout. It has only the parameterless constructor, so a caller
    ''' creates it with New() and then supplies content through SetFormula and SetToReport.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB074"
            DocumentName = "EB074"
        End Sub

        ''' <summary>
        ''' Passes the header and the list to Recebe under "f" and then "lstRegistoEscola".
        ''' </summary>
        Public Sub SetFormula(f As Global.Relatorios.Alunos.EB074.Construtor, lstRegistoEscola As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB074.RegistoParticipacao))
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
            Global.Relatorios.Conteudo.Recebe(Me, "lstRegistoEscola", lstRegistoEscola)
        End Sub

        ''' <summary>
        ''' Takes an untyped Object and passes it to Recebe under "dataR".
        ''' </summary>
        Public Sub SetToReport(dataR As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "dataR", dataR)
        End Sub
    End Class

End Namespace
