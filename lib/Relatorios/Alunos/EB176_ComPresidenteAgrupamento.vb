' Layout Relatorios.Alunos.EB176_ComPresidenteAgrupamento: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB176_ComPresidenteAgrupamento
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB176_ComPresidenteAgrupamento"
            DocumentName = "EB176_ComPresidenteAgrupamento"
        End Sub

        ''' <summary>
        ''' Runs the parameterless constructor first, so the report is named before Conteudo.Recebe
        ''' receives the Construtor under "r".
        ''' </summary>
        Public Sub New(r As Global.Relatorios.Alunos.EB176_ComPresidenteAgrupamento.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "r", r)
        End Sub

        Public Sub AddSource(formulas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB176_ComPresidenteAgrupamento.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Class Construtor

            Public Property IDRelatorio As String
        End Class

        ''' <summary>
        ''' Has the six string fields of the EB176_Agrupamento Formula plus Presidente, also a
        ''' string. A list of these goes to AddSource in one call under the key "formulas".
        ''' </summary>
        Public Class Formula

            Public Property Ano As String
            Public Property Dia As String
            Public Property Escola As String
            Public Property Hora As String
            Public Property Presidente As String
            Public Property Sala As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
