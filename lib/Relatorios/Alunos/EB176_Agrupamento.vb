' Layout Relatorios.Alunos.EB176_Agrupamento: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB176_Agrupamento
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB176_Agrupamento"
            DocumentName = "EB176_Agrupamento"
        End Sub

        ''' <summary>
        ''' Sets the names through the parameterless constructor, then passes the Construtor to
        ''' Conteudo.Recebe under the key "r".
        ''' </summary>
        Public Sub New(r As Global.Relatorios.Alunos.EB176_Agrupamento.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "r", r)
        End Sub

        ''' <summary>
        ''' Takes the whole list in one call under the key "formulas". Each Formula is one entry
        ''' with Ano, Dia, Escola, Hora, Sala and Turma, all strings.
        ''' </summary>
        Public Sub AddSource(formulas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB176_Agrupamento.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Class Construtor

            Public Property IDRelatorio As String
        End Class

        Public Class Formula

            Public Property Ano As String
            Public Property Dia As String
            Public Property Escola As String
            Public Property Hora As String
            Public Property Sala As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
