' Layout family Relatorios.Alunos.EB184: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB184

    ''' <summary>
    ''' Formula gathers one student's whole record, identity fields plus six lists of yearly
    ''' AvaliacaoAnual entries. Relatorio, the Telerik report "EB184", receives it as a single
    ''' object through SetToReport. SetToReport passes it to Conteudo.Recebe under "f1". No list of
    ''' rows is involved: each report instance takes one Formula.
    ''' </summary>
    Public Class Formula

        ''' <summary>
        ''' The six AvaliacoesAnuais lists share one element type and differ only by the stage their
        ''' name gives. Each one is independent and stays Nothing unless assigned.
        ''' </summary>
        Public Property AvaliacoesAnuais_CEF As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)
        Public Property AvaliacoesAnuais_PrimeiroCiclo As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)
        Public Property AvaliacoesAnuais_Secundario As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)
        Public Property AvaliacoesAnuais_SegundoCiclo As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)
        Public Property AvaliacoesAnuais_TerceiroCiclo As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)
        Public Property AvaliacoesAnuais_Vocacional As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)
        Public Property CargoServicosAdministrativos As String
        Public Property Concelho As String
        Public Property DataNascimento As String
        Public Property Freguesia As String
        Public Property IDRelatorio As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumDocID As String
        Public Property NumProcesso As String
        Public Property Observacoes As String
        Public Property TipoDocID As String

        Public Class AvaliacaoAnual
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB184"
            DocumentName = "EB184"
        End Sub

        ''' <summary>
        ''' One Formula per call; it goes through Recebe, not AcrescentaDados.
        ''' </summary>
        Public Sub SetToReport(f1 As Global.Relatorios.Alunos.EB184.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f1", f1)
        End Sub
    End Class

End Namespace
