' Layout Relatorios.Alunos.AN13: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Unlike AN11_2025 and AN15, this report takes its table as one Formula object that holds the
    ''' rows in Notas. That object is handed over in SetToReport, and there is no AddRows.
    ''' </summary>
    Public Class AN13
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN13"
            DocumentName = "AN13"
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor, so Name and DocumentName are set before Me
        ''' reaches Recebe. Both strings are then forwarded under keys that match their parameter
        ''' names.
        ''' </summary>
        Public Sub New(valor1 As String, valor2 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The whole Formula, row list included, goes to Recebe under the single key "dadosMapa".
        ''' The scalar members do not go through the constructor.
        ''' </summary>
        Public Sub SetToReport(dadosMapa As Global.Relatorios.Alunos.AN13.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosMapa", dadosMapa)
        End Sub

        Public Class Formula

            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property Disciplina As Object
            Public Property Escola As String
            ''' <summary>
            ''' Starts as a new empty list, so a fresh Formula can take rows through Notas.Add
            ''' without the caller creating one. If Nothing is assigned here, a later Add throws
            ''' NullReferenceException.
            ''' </summary>
            Public Property Notas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN13.Formula.Nota) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN13.Formula.Nota)
            Public Property Periodo As String
            Public Property Turma As Object

            ''' <summary>
            ''' One table row holds sixteen numbered Cabecalho properties and sixteen numbered Nota
            ''' properties, each running 1 to 16, plus Nome and Numero. All are Object, so any value
            ''' fits and an unset one reads Nothing. For example, index 5 picks Cabecalho5 and
            ''' Nota5.
            ''' </summary>
            Public Class Nota

                Public Property Cabecalho1 As Object
                Public Property Cabecalho2 As Object
                Public Property Cabecalho3 As Object
                Public Property Cabecalho4 As Object
                Public Property Cabecalho5 As Object
                Public Property Cabecalho6 As Object
                Public Property Cabecalho7 As Object
                Public Property Cabecalho8 As Object
                Public Property Cabecalho9 As Object
                Public Property Cabecalho10 As Object
                Public Property Cabecalho11 As Object
                Public Property Cabecalho12 As Object
                Public Property Cabecalho13 As Object
                Public Property Cabecalho14 As Object
                Public Property Cabecalho15 As Object
                Public Property Cabecalho16 As Object
                Public Property Nome As Object
                Public Property Nota1 As Object
                Public Property Nota2 As Object
                Public Property Nota3 As Object
                Public Property Nota4 As Object
                Public Property Nota5 As Object
                Public Property Nota6 As Object
                Public Property Nota7 As Object
                Public Property Nota8 As Object
                Public Property Nota9 As Object
                Public Property Nota10 As Object
                Public Property Nota11 As Object
                Public Property Nota12 As Object
                Public Property Nota13 As Object
                Public Property Nota14 As Object
                Public Property Nota15 As Object
                Public Property Nota16 As Object
                Public Property Numero As Object
            End Class
        End Class
    End Class

End Namespace
