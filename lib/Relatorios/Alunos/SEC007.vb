' Layout family Relatorios.Alunos.SEC007: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.SEC007

    Public Class Construtor

        Public Property Ano As Object
        Public Property AnoLetivo As String
        Public Property Curso As String
        Public Property CursoEcoFinanciado As Object
        Public Property DTNome As Object
        Public Property Escola As Object
        Public Property IDRelatorio As String
        Public Property Turma As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "SEC007"
            DocumentName = "SEC007"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.SEC007.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        Public Sub SetCabecalhoDaTabela(cabecalhoDisciplinasTyped As Global.Relatorios.Alunos.SEC007.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoDisciplinasTyped", cabecalhoDisciplinasTyped)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace

Namespace Relatorios.Alunos.SEC007.Formula

    Public Class Nota
    End Class

End Namespace
