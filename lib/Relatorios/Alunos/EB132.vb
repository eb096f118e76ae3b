' Layout Relatorios.Alunos.EB132: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB132
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB132"
            DocumentName = "EB132"
        End Sub

        ''' <summary>
        ''' Chains to New(), so the report is named EB132 before the Construtor goes to Recebe under
        ''' "dto".
        ''' </summary>
        Public Sub New(dto As Global.Relatorios.Alunos.EB132.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dto", dto)
        End Sub

        ''' <summary>
        ''' Takes the list whole through Recebe under "formulas", whereas EB117 and EB118 add their
        ''' rows through AcrescentaDados.
        ''' </summary>
        Public Sub SetToReport(formulas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB132.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "formulas", formulas)
        End Sub

        Public Class Construtor

            ''' <summary>
            ''' Cargo sits in the header and is set once, while Formula keeps Dia, Professor and
            ''' Tempo as Object.
            ''' </summary>
            Public Property Cargo As Object
            Public Property DataXaY As String
            Public Property IDRelatorio As String
        End Class

        Public Class Formula

            Public Property Dia As Object
            Public Property Professor As Object
            Public Property Tempo As Object
        End Class
    End Class

End Namespace
