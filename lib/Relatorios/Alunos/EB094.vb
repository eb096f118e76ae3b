' Layout family Relatorios.Alunos.EB094: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB094

    ''' <summary>
    ''' Compared with the EB095 Construtor, this one has ComGrelha instead of EFinanciado, and its
    ''' Concelho and Naturalidade are Object rather than String.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivoConclusao As String
        Public Property CargoServAdmin As Object
        Public Property ChefeSAE As Object
        Public Property Ciclo As String
        Public Property ComAproveitamento As String
        Public Property ComGrelha As Boolean
        Public Property Concelho As Object
        Public Property ConcelhoEscola As String
        Public Property Concluiu_Frequenta As String
        Public Property DataNascimento As Object
        Public Property Estrangeiro As Object
        Public Property Freguesia As String
        Public Property IDRelatorio As String
        Public Property IncluirRegistosParticipacao As Boolean
        Public Property Mencao As String
        Public Property Naturalidade As Object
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
        ''' Name and DocumentName become "EB094", the namespace name, not the class name Relatorio.
        ''' </summary>
        Public Sub New()
            Name = "EB094"
            DocumentName = "EB094"
        End Sub

        ''' <summary>
        ''' The Construtor and then the list go to Recebe under the keys "c" and "rPs". Nothing here
        ''' ties the list to the IncluirRegistosParticipacao flag; each is set and passed on its
        ''' own.
        ''' </summary>
        Public Sub New(c As Global.Relatorios.Alunos.EB094.Construtor, rPs As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB094.RegistoParticipacao))
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
            Global.Relatorios.Conteudo.Recebe(Me, "rPs", rPs)
        End Sub

        ''' <summary>
        ''' The DataTable goes to AcrescentaDados under "dT", separately from the two constructor
        ''' values.
        ''' </summary>
        Public Sub AddSource(dT As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dT", dT)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
