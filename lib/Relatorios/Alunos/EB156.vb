' Layout family Relatorios.Alunos.EB156: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB156

    ''' <summary>
    ''' Handed to Relatorio's constructor, which takes it as Object. Booleans such as
    ''' MostraAvaliacaoGlobal and ComDominiosParametros start as False, while MostraTransita and
    ''' Transita are Object.
    ''' </summary>
    Public Class Construtor

        Public Property Ano As Object
        Public Property AnoLetivo As String
        Public Property ApreciacaoGlobal As Object
        Public Property ComDominiosParametros As Boolean
        Public Property CursoEcoFinanciado As Boolean
        Public Property DiretoraTurma As Object
        Public Property IDRelatorio As String
        Public Property MedidasApoio As Object
        Public Property MostraAvaliacaoGlobal As Boolean
        Public Property MostraTransita As Object
        Public Property Observacoes As Object
        Public Property Periodo As String
        Public Property Transita As Object
        Public Property Turma As Object
    End Class

    Public Class Formula

        Public Property Disciplina As Object
        ' The rows come from a table (ToTypedList): the module, its grade and the subject's absences are printed too.
        Public Property Modulo As Object
        Public Property Nota As Object
        Public Property Faltas As Object
        ''' <summary>
        ''' Starts as a new empty list, so on a fresh Formula the property is never Nothing and
        ''' items can be added without creating the list first. Assigning Nothing afterwards would
        ''' undo that.
        ''' </summary>
        Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB156.Formula.Parametros) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB156.Formula.Parametros)
        ''' <summary>
        ''' Likewise starts empty; it holds Sintaxe entries whose only field is Nome.
        ''' </summary>
        Public Property ListaSintase As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB156.Formula.Sintaxe) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB156.Formula.Sintaxe)

        ''' <summary>
        ''' Entry kept in ListaDados, pairing a Parametro with a Nota, both typed Object.
        ''' </summary>
        Public Class Parametros

            Public Property Nota As Object
            Public Property Parametro As Object
        End Class

        Public Class Sintaxe

            Public Property Nome As Object
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB156"
            DocumentName = "EB156"
        End Sub

        Public Sub New(construtor As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' Takes Object and passes it through Conteudo.Recebe under "formulas"; nothing forces it
        ''' to be a collection of Formula.
        ''' </summary>
        Public Sub SetToReport(formulas As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "formulas", formulas)
        End Sub
    End Class

End Namespace
