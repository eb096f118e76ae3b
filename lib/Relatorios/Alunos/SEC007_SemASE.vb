' Layout family Relatorios.Alunos.SEC007_SemASE: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.SEC007_SemASE

    ''' <summary>
    ''' Same shape as SEC007.Relatorio, under the name SEC007_SemASE. It takes a SEC007.Construtor
    ''' at construction, DataTables through AddSource and a SEC007.Formula.Nota header. Each goes to
    ''' Relatorios.Conteudo under the same keys SEC007 uses: "valor1", "dt" and
    ''' "cabecalhoDisciplinasTyped".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "SEC007_SemASE"
            DocumentName = "SEC007_SemASE"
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
