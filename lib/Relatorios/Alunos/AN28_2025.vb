' Layout Relatorios.Alunos.AN28_2025: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report view whose constructor arguments and notes source are all typed Object, so only the
    ''' evaluation list's element type is checked by the compiler.
    ''' </summary>
    Public Class AN28_2025
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN28_2025"
            DocumentName = "AN28_2025"
        End Sub

        ''' <summary>
        ''' valor1 and valor2 are Object, so this signature does not require the Construtor and
        ''' Configuracao declared below. Whatever is given goes to Recebe under "valor1" and
        ''' "valor2", beside the _is3Trimestre and isSinteseValor flags.
        ''' </summary>
        Public Sub New(valor1 As Object, valor2 As Object, _is3Trimestre As Boolean, isSinteseValor As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
            Global.Relatorios.Conteudo.Recebe(Me, "_is3Trimestre", _is3Trimestre)
            Global.Relatorios.Conteudo.Recebe(Me, "isSinteseValor", isSinteseValor)
        End Sub

        ''' <summary>
        ''' Object parameter: a DataTable, a list or Nothing all compile and go to AcrescentaDados
        ''' under "sourceNotas".
        ''' </summary>
        Public Sub AddSource(sourceNotas As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "sourceNotas", sourceNotas)
        End Sub

        ''' <summary>
        ''' Reuses the key "valor1" already given to the constructor's first argument, here through
        ''' AcrescentaDados.
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.ParametroAvaliacao.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
        End Class

        ''' <summary>
        ''' All thirteen members are String, Ano and Turma included.
        ''' </summary>
        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As String
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property CicloEnsino As String
            Public Property IDRelatorio As String
            Public Property Legenda As String
            Public Property MedidasApoio As String
            Public Property NomeAluno As String
            Public Property Periodo As String
            Public Property TituloDocente As String
            Public Property Transita As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
