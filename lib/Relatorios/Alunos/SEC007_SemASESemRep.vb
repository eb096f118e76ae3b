' Layout family Relatorios.Alunos.SEC007_SemASESemRep: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.SEC007_SemASESemRep

    ''' <summary>
    ''' Takes the same inputs as SEC007 under the name SEC007_SemASESemRep. Its table and header go
    ''' to Relatorios.Conteudo under the keys "data" and "f".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "SEC007_SemASESemRep"
            DocumentName = "SEC007_SemASESemRep"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.SEC007.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' The key follows the parameter name, so renaming data or f here changes the key the
        ''' report is given.
        ''' </summary>
        Public Sub AddSource(data As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "data", data)
        End Sub

        Public Sub SetCabecalhoDaTabela(f As Global.Relatorios.Alunos.SEC007.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
