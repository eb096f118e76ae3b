' Layout Relatorios.Alunos.EB144a: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB144a
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB144a"
            DocumentName = "EB144a"
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor, so the report already carries its name when
        ''' Conteudo.Recebe receives it with the Construtor under the key "valor1".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB144a.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(formula As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB144a.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formula", formula)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property DataInicio As String
            Public Property DataTermo As String
            Public Property IDRelatorio As String
        End Class

        ''' <summary>
        ''' Item type for the list given to AddSource. AnoTurma, Dia and Disciplina are strings,
        ''' while Escola, Hora and Professor are Object and accept a value of any type.
        ''' </summary>
        Public Class Formula

            Public Property AnoTurma As String
            Public Property Dia As String
            Public Property Disciplina As String
            Public Property Escola As Object
            Public Property Hora As Object
            Public Property Professor As Object
        End Class
    End Class

End Namespace
