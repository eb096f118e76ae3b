' Layout Relatorios.Profissional.P18: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Report built from a Construtor header and a Configuracao, both passed through Recebe in the
    ''' constructor. The rows are added later by AddSource.
    ''' </summary>
    Public Class P18
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P18"
            DocumentName = "P18"
        End Sub

        Public Sub New(_init As Global.Relatorios.Profissional.P18.Construtor, _cfg As Global.Relatorios.Profissional.P18.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "_init", _init)
            Global.Relatorios.Conteudo.Recebe(Me, "_cfg", _cfg)
        End Sub

        ''' <summary>
        ''' The parameter is an IOrderedEnumerable, so the caller must pass the result of an OrderBy
        ''' or ThenBy query, and the row order is fixed before the report sees it. The query stays
        ''' deferred, so each enumeration runs it again against its source.
        ''' </summary>
        Public Sub AddSource(listaordenada As System.Linq.IOrderedEnumerable(Of Global.Relatorios.Profissional.P18.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "listaordenada", listaordenada)
        End Sub

        ''' <summary>
        ''' The only flag, AlunoPorPagina, starts False when the caller leaves it unset.
        ''' </summary>
        Public Class Configuracao

            Public Property AlunoPorPagina As Boolean
        End Class

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property NomeCurso As Object
            Public Property NomeMod As String
            Public Property NomeTurma As Object
        End Class

        ''' <summary>
        ''' Nome and NumProcesso carry the student; Disciplina and IDDisciplina carry the subject.
        ''' ModuloAtraso1 to ModuloAtraso17 are 17 module slots. Every field is Object and is
        ''' Nothing until set.
        ''' </summary>
        Public Class Formula

            Public Property Disciplina As Object
            Public Property IDDisciplina As Object
            Public Property ModuloAtraso1 As Object
            Public Property ModuloAtraso2 As Object
            Public Property ModuloAtraso3 As Object
            Public Property ModuloAtraso4 As Object
            Public Property ModuloAtraso5 As Object
            Public Property ModuloAtraso6 As Object
            Public Property ModuloAtraso7 As Object
            Public Property ModuloAtraso8 As Object
            Public Property ModuloAtraso9 As Object
            Public Property ModuloAtraso10 As Object
            Public Property ModuloAtraso11 As Object
            Public Property ModuloAtraso12 As Object
            Public Property ModuloAtraso13 As Object
            Public Property ModuloAtraso14 As Object
            Public Property ModuloAtraso15 As Object
            Public Property ModuloAtraso16 As Object
            Public Property ModuloAtraso17 As Object
            Public Property Nome As Object
            Public Property NumProcesso As Object
        End Class
    End Class

End Namespace
