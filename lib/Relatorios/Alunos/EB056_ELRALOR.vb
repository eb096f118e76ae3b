' Layout Relatorios.Alunos.EB056_ELRALOR: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB056_ELRALOR: after New() sets the name, the constructor passes a
    ''' Construtor and an untyped second value to Conteudo.Recebe under the keys c and valor2.
    ''' AddSource passes an untyped dt, and AddSourceToAvaliacaoGlobal a list of
    ''' ParametroAvaliacao.Formula, to Conteudo.AcrescentaDados. Configuracao holds Boolean flags
    ''' and NumeroAluno.
    ''' </summary>
    Public Class EB056_ELRALOR
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB056_ELRALOR"
            DocumentName = "EB056_ELRALOR"
        End Sub

        Public Sub New(c As Global.Relatorios.Alunos.EB056_ELRALOR.Construtor, valor2 As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' dt is Object here, while EB056_EX's AddSource takes a DataTable, so the compiler does
        ''' not check what is passed.
        ''' </summary>
        Public Sub AddSource(dt As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        Public Sub AddSourceToAvaliacaoGlobal(valor1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.ParametroAvaliacao.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
            ''' <summary>
            ''' NumeroAluno is an Integer here but an Enums.NumeroAluno in EB056_EX's Configuracao,
            ''' so the two Configuracao types are not interchangeable.
            ''' </summary>
            Public Property NumeroAluno As Integer
        End Class

        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As Object
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property ECT As Object
            Public Property EncEducacao As String
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As Object
            Public Property MoradaEE As String
            Public Property Nivel As String
            Public Property NomeAluno As String
            ''' <summary>
            ''' NProcesso is the only Integer in Construtor and reads 0 when unset.
            ''' </summary>
            Public Property NProcesso As Integer
            Public Property PAF As Object
            Public Property Periodo As String
            Public Property TituloDocente As String
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
