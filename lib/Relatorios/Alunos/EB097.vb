' Layout Relatorios.Alunos.EB097: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' This report has no AddSource; its whole data set arrives as one Formula through SetToReport.
    ''' </summary>
    Public Class EB097
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB097"
            DocumentName = "EB097"
        End Sub

        Public Sub New(c As Global.Relatorios.Alunos.EB097.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
        End Sub

        ''' <summary>
        ''' Passes the Formula to Recebe under "formula", rather than to AcrescentaDados as the
        ''' other reports do with their row data.
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB097.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub

        Public Class Construtor

            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
            Public Property Turma As Object
        End Class

        Public Class Formula

            ''' <summary>
            ''' Starts as a new empty list for each Formula, so callers can add Dados items straight
            ''' away. The property is still settable, so a caller can replace the list or set it to
            ''' Nothing.
            ''' </summary>
            Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB097.Formula.Dados) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB097.Formula.Dados)

            ''' <summary>
            ''' Four Object properties per item. Unset ones stay Nothing.
            ''' </summary>
            Public Class Dados

                Public Property Disciplina As Object
                Public Property LinhaVermelha As Object
                Public Property Professor As Object
                Public Property Tempo As Object
            End Class
        End Class
    End Class

End Namespace
