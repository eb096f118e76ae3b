' Layout family Relatorios.Alunos.EB115: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB115

    Public Class PintarColunas
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB115"
            DocumentName = "EB115"
        End Sub

        ''' <summary>
        ''' Chains to New(), then hands its eight arguments to Recebe in parameter order, each under
        ''' a key equal to its parameter name; six are Object, so the compiler checks only the first
        ''' and the last.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, valor2 As Object, valor3 As Object, valor4 As Object, valor5 As Object, valor6 As Object, valor7 As Object, pc As Global.Relatorios.Alunos.EB115.PintarColunas)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "valor7", valor7)
            Global.Relatorios.Conteudo.Recebe(Me, "pc", pc)
        End Sub

        ''' <summary>
        ''' Table data go through AcrescentaDados under "tabela", while the header object from
        ''' SetCabecalhoDaTabela goes through Recebe under "fp".
        ''' </summary>
        Public Sub AddSource(tabela As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "tabela", tabela)
        End Sub

        Public Sub SetCabecalhoDaTabela(fp As Global.Relatorios.Alunos.EB115.Formula.Parametros)
            Global.Relatorios.Conteudo.Recebe(Me, "fp", fp)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace

Namespace Relatorios.Alunos.EB115.Formula

    ''' <summary>
    ''' Formula is a namespace here, not a class, so Parametros is reached by the namespace path
    ''' EB115.Formula.Parametros.
    ''' </summary>
    Public Class Parametros
    End Class

End Namespace
