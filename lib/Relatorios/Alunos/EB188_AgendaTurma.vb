' Layout family Relatorios.Alunos.EB188_AgendaTurma: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB188_AgendaTurma

    ''' <summary>
    ''' Formula is one class agenda entry, and RelatorioEB188 is the Telerik report that takes a
    ''' list of them. The Boolean constructor chains to the parameterless one, which sets Name and
    ''' DocumentName to "EB188", then passes "portugal". SetToReport passes the entries under "fmls"
    ''' through Recebe.
    ''' </summary>
    Public Class Formula

        Public Property Ano As Integer
        Public Property AnoTurma As String
        Public Property Atividade As String
        Public Property Colorir As Boolean
        Public Property Data As Date
        Public Property Datas As String
        ''' <summary>
        ''' EntreDatas and Datas are the fields this entry has beyond the EB188_AgendaEscola_3 row,
        ''' with AnoTurma.
        ''' </summary>
        Public Property EntreDatas As Boolean
        Public Property IDRelatorio As String
        Public Property Mes As String
        Public Property Tempo As String
        Public Property Turma As String
    End Class

    Public Class RelatorioEB188
        Inherits Telerik.Reporting.Report

        Public Sub New()
            ' Same Name as EB188_AgendaEscola_3.RelatorioEB188; the namespace is what separates
            ' them.
            Name = "EB188"
            DocumentName = "EB188"
        End Sub

        Public Sub New(portugal As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "portugal", portugal)
        End Sub

        Public Sub SetToReport(fmls As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB188_AgendaTurma.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "fmls", fmls)
        End Sub
    End Class

End Namespace
