' Layout Relatorios.Alunos.EB067_HLT: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB067_HLT layout. Unlike the other layouts here, one of its settings
    ''' lives in a Telerik report parameter rather than going through Conteudo.
    ''' </summary>
    Public Class EB067_HLT
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' The property has no backing field: it reads and writes the report parameter of the same
        ''' name. Report expressions that refer to that parameter therefore see the value set here.
        ''' </summary>
        Public Property AssinaturaServicosAdministrativos As Boolean
            Get
                ' Value is an Object, and the return converts it to Boolean at run time. Under VB
                ' conversion rules, a parameter value of Nothing reads as False.
                Return ReportParameters("AssinaturaServicosAdministrativos").Value
            End Get
            Set(value As Boolean)
                ' Stores the Boolean in the parameter's Value, replacing whatever value it held
                ' before.
                ReportParameters("AssinaturaServicosAdministrativos").Value = value
            End Set
        End Property

        Public Sub New()
            Name = "EB067_HLT"
            DocumentName = "EB067_HLT"
        End Sub

        ''' <summary>
        ''' The String goes to Recebe under the key "valor1".
        ''' </summary>
        Public Sub New(valor1 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Makes six Recebe calls, one per argument in order, each keyed by its parameter name.
        ''' valor4 to valor6 are Object, so their types are not checked.
        ''' </summary>
        Public Sub SetToReport(periodo As Global.Relatorios.Common.SubHorario.Tipo, mytabela As Global.Relatorios.Alunos.EB067_HLT_PR.Formula, valor3 As String, valor4 As Object, valor5 As Object, valor6 As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "periodo", periodo)
            Global.Relatorios.Conteudo.Recebe(Me, "mytabela", mytabela)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
        End Sub
    End Class

End Namespace
