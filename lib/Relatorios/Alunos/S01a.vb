' Layout family Relatorios.Alunos.S01a: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.S01a

    Public Class Formula

        ''' <summary>
        ''' Same header layout as the Formula of RelatorioSEC001_SEC001_CC, plus DecretoLei,
        ''' DocumentoAluno and the two LivroTermos members, and without the two TextoMediaFinal
        ''' members.
        ''' </summary>
        Public Property AnoConclusao As String
        Public Property CargoServicosAdmin As String
        Public Property ChefeSAe As String
        Public Property Ciclo As Object
        Public Property ComColunaComponente As Boolean
        Public Property Concelho As Object
        Public Property ConcelhoEscola As String
        Public Property Concluiu_Frequenta As String
        Public Property DataDiploma As String
        Public Property DataNascimento As String
        Public Property DecretoLei As String
        Public Property DescricaoPat As String
        Public Property DocumentoAluno As Object
        Public Property Estrangeiro As Object
        Public Property Freguesia As Object
        ''' <summary>
        ''' ListaDados starts as Nothing and holds the Dados of this namespace, not those of
        ''' RelatorioSEC001_SEC001_CC, even though both have the same seven members.
        ''' </summary>
        Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.S01a.Formula.Dados)
        Public Property LivroTermosFolha As Object
        Public Property LivroTermosNum As Object
        Public Property MediaFinalAcessoSuperior As String
        Public Property MediaFinalAcessoSuperiorCursoSemEF As String
        ''' <summary>
        ''' MediaFinalCurso and MediaFinalCursoSemEF are Object here but String in
        ''' RelatorioSEC001_SEC001_CC, so code that moves values between the two must convert them.
        ''' </summary>
        Public Property MediaFinalCurso As Object
        Public Property MediaFinalCursoSemEF As Object
        Public Property Naturalidade As Object
        Public Property NomeAluno As String
        Public Property NomeCurso As Object
        Public Property NomeEscola As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NomePat As Object
        Public Property NotaPat As Object
        Public Property NProcesso As String
        Public Property Tecnologico As Boolean

        Public Class Dados

            Public Property Componente As String
            Public Property Disciplina As String
            Public Property Nota10Ano As String
            Public Property Nota11Ano As String
            Public Property Nota12Ano As String
            Public Property NotaExame As String
            Public Property NotaFinal As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S01a"
            DocumentName = "S01a"
        End Sub

        ''' <summary>
        ''' Chains to Me.New() for the name, then passes the flag under "eFinanciada" and the text
        ''' under "valor2".
        ''' </summary>
        Public Sub New(eFinanciada As Boolean, valor2 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "eFinanciada", eFinanciada)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' Passes the whole Formula under the key "frm", where RelatorioSEC001_SEC001_CC uses
        ''' "certidao".
        ''' </summary>
        Public Sub SetToReport(frm As Global.Relatorios.Alunos.S01a.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "frm", frm)
        End Sub
    End Class

End Namespace
