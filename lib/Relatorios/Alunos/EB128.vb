' Layout family Relatorios.Alunos.EB128: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB128

    ''' <summary>
    ''' Wraps a single Object member, so whatever Lista holds reaches the report inside one Formula.
    ''' </summary>
    Public Class Formula

        Public Property Lista As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB128"
            DocumentName = "EB128"
        End Sub

        ''' <summary>
        ''' Chains to New() first, then passes valor1 to Recebe under "valor1".
        ''' </summary>
        Public Sub New(valor1 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB128.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
