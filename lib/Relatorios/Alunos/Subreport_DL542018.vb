' Layout Relatorios.Alunos.Subreport_DL542018: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport that takes the EB205_PlanoTurma.Construtor data and a title at construction.
    ''' SetToReport then appends a Formula's Dados list of Numero, Nome and Medidas rows. Dados and
    ''' Formula are nested inside the report class, so callers name them Subreport_DL542018.Dados
    ''' and Subreport_DL542018.Formula.
    ''' </summary>
    Public Class Subreport_DL542018
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_DL542018"
            DocumentName = "Subreport_DL542018"
        End Sub

        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, titulo As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
        End Sub

        Public Sub SetToReport(f As Global.Relatorios.Alunos.Subreport_DL542018.Formula)
            ' A Nothing Formula is skipped without error. A Formula whose Dados is Nothing is
            ' still passed on.
            If f IsNot Nothing Then Global.Relatorios.Conteudo.AcrescentaDados(Me, "Dados", f.Dados)
        End Sub

    Public Class Dados

        Public Property Medidas As Object
        Public Property Nome As Object
        Public Property Numero As Object
    End Class

    Public Class Formula

        ''' <summary>
        ''' Not initialised, so it stays Nothing until a caller assigns a list.
        ''' </summary>
        Public Property Dados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.Subreport_DL542018.Dados)
    End Class
    End Class

End Namespace
