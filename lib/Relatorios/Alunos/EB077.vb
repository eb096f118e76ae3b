' Layout Relatorios.Alunos.EB077: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB077 layout. Its header, table header and rows each reach Conteudo
    ''' through a separate call.
    ''' </summary>
    Public Class EB077
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB077"
            DocumentName = "EB077"
        End Sub

        ''' <summary>
        ''' The Construtor goes to Recebe under "valor1".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB077.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' The DataTable goes to AcrescentaDados under "td".
        ''' </summary>
        Public Sub AddSource(td As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "td", td)
        End Sub

        ''' <summary>
        ''' The table header goes to Recebe rather than AcrescentaDados, under "r77".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(r77 As Global.Relatorios.Alunos.EB077.NomeDisciplinas)
            Global.Relatorios.Conteudo.Recebe(Me, "r77", r77)
        End Sub

        ''' <summary>
        ''' Ano, Escola, TituloDocente and Turma are Object. The two date fields are plain strings.
        ''' </summary>
        Public Class Construtor

            Public Property Ano As Object
            Public Property DataInicio As String
            Public Property DataTermo As String
            Public Property Escola As Object
            Public Property IDRelatorio As String
            Public Property LocalidadeEscola As String
            Public Property OrgaoGestao As String
            Public Property TituloDocente As Object
            Public Property Turma As Object
        End Class

        ''' <summary>
        ''' Type of the value passed to SetCabecalhoDaTabela.
        ''' </summary>
        Public Class NomeDisciplinas
        End Class
    End Class

End Namespace
