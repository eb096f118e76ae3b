' Layout family Relatorios.Alunos.EB047: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB047

    ''' <summary>
    ''' Types for layout EB047: Construtor holds AnoLetivo and IDRelatorio for the Relatorio
    ''' constructor, and Formula is one row; the filled list goes to SetToReport. Both the
    ''' constructor argument and the list are passed to Conteudo.Recebe, under the keys constr and
    ''' source.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
    End Class

    Public Class Formula

        Public Property AnoTurma As Object
        Public Property MaiorOuIgual3 As Object
        Public Property MenorOuIgual2 As Object
        Public Property MenorOuIgual3 As Object
        Public Property Nota1 As Object
        Public Property Nota2 As Object
        Public Property Nota3 As Object
        Public Property Nota4 As Object
        Public Property Nota5 As Object
        Public Property NotasNegativas As Double
        Public Property NotasPositivas As Double
        Public Property NotasSucesso As Double
        ''' <summary>
        ''' PercentagemNota1 to PercentagemNota5 are Doubles set by the caller; nothing here derives
        ''' them from the Object properties Nota1 to Nota5, so both sets must be filled.
        ''' </summary>
        Public Property PercentagemNota1 As Double
        Public Property PercentagemNota2 As Double
        Public Property PercentagemNota3 As Double
        Public Property PercentagemNota4 As Double
        Public Property PercentagemNota5 As Double
        Public Property Periodo As Object
        ''' <summary>
        ''' Left unset, PrimeiroCiclo reads False.
        ''' </summary>
        Public Property PrimeiroCiclo As Boolean
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB047"
            DocumentName = "EB047"
        End Sub

        Public Sub New(constr As Global.Relatorios.Alunos.EB047.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constr", constr)
        End Sub

        ''' <summary>
        ''' The list goes to Recebe as one value under the key source, not through AcrescentaDados.
        ''' </summary>
        Public Sub SetToReport(source As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB047.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "source", source)
        End Sub
    End Class

End Namespace
