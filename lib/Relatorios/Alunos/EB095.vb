' Layout family Relatorios.Alunos.EB095: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB095

    ''' <summary>
    ''' Carries the same fields as the EB094 Construtor, except that EFinanciado takes the place of
    ''' ComGrelha and Concelho and Naturalidade are String rather than Object.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivoConclusao As String
        Public Property CargoServAdmin As Object
        Public Property ChefeSAE As Object
        Public Property Ciclo As String
        Public Property ComAproveitamento As String
        Public Property Concelho As String
        Public Property ConcelhoEscola As String
        Public Property Concluiu_Frequenta As String
        ''' <summary>
        ''' DataNascimento, EFinanciado, Estrangeiro, CargoServAdmin, ChefeSAE and TipoDoc are
        ''' Object and stay Nothing when unset. IncluirRegistosParticipacao stays False.
        ''' </summary>
        Public Property DataNascimento As Object
        Public Property EFinanciado As Object
        Public Property Estrangeiro As Object
        Public Property Freguesia As String
        Public Property IDRelatorio As String
        Public Property IncluirRegistosParticipacao As Boolean
        Public Property Mencao As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeEscola As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumDoc As String
        Public Property NumProcAluno As String
        Public Property TipoDoc As Object
    End Class

    Public Class RegistoParticipacao
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Name and DocumentName become "EB095", the namespace name, not the class name Relatorio.
        ''' </summary>
        Public Sub New()
            Name = "EB095"
            DocumentName = "EB095"
        End Sub

        ''' <summary>
        ''' Passes the Construtor and the list to Recebe under "c" and "rPs". The list element type
        ''' is this namespace's RegistoParticipacao, so a list built for EB094 is not accepted.
        ''' </summary>
        Public Sub New(c As Global.Relatorios.Alunos.EB095.Construtor, rPs As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB095.RegistoParticipacao))
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
            Global.Relatorios.Conteudo.Recebe(Me, "rPs", rPs)
        End Sub

        ''' <summary>
        ''' Unlike EB094, this takes Object rather than a DataTable, so any value is accepted. It is
        ''' passed to AcrescentaDados under "f".
        ''' </summary>
        Public Sub AddSource(f As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "f", f)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
