' Layout Relatorios.Alunos.EB232: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' All data arrives in the constructor: one Cabecalho and a list of Linha, passed under
    ''' "cabecalho" and "linhas" after Name and DocumentName are set to "EB232".
    ''' </summary>
    Public Class EB232
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB232"
            DocumentName = "EB232"
        End Sub

        Public Sub New(cabecalho As Global.Relatorios.Alunos.EB232.Cabecalho, linhas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB232.Linha))
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "linhas", linhas)
        End Sub

        ''' <summary>
        ''' Four numbered slots, 1P to 4P, hold the SinteseGlobal values. NumMomentos is Object, so
        ''' nothing ties it to those slots, and a value above 4 has no slot to fill.
        ''' </summary>
        Public Class Cabecalho

            Public Property Alineas As Object
            Public Property Ano As Object
            Public Property AnoLetivo As Object
            Public Property CicloEnsino As Object
            Public Property CodigoPostalEE As Object
            ''' <summary>
            ''' Object rather than Boolean, so it can hold Nothing or any value.
            ''' </summary>
            Public Property EhSemestral As Object
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As Object
            Public Property MoradaEE As Object
            ''' <summary>
            ''' The four Mostra flags are Boolean and default to False. Every other member of this
            ''' class is Object or String and starts as Nothing.
            ''' </summary>
            Public Property MostraDominiosEParametros As Boolean
            Public Property MostraMorada As Boolean
            Public Property MostraSintesesGlobais As Boolean
            Public Property MostraSintesesPorDisciplina As Boolean
            Public Property NomeAluno As Object
            Public Property NomeEncEducacao As Object
            Public Property NProcesso As Object
            Public Property NumMomentos As Object
            Public Property ResultadoFinal As Object
            Public Property SinteseGlobal1P As Object
            Public Property SinteseGlobal2P As Object
            Public Property SinteseGlobal3P As Object
            Public Property SinteseGlobal4P As Object
            Public Property Turma As Object
        End Class

        ''' <summary>
        ''' One row with four fixed slots, 1P to 4P, for each of ClassDominio, Classificacao, Nota
        ''' and Sintese, plus Disciplina, Dominio, Parametro, FaltasI and FaltasJ. Rows are built
        ''' with object initializers, since no constructor takes arguments.
        ''' </summary>
        Public Class Linha

            Public Property ClassDominio1P As Object
            Public Property ClassDominio2P As Object
            Public Property ClassDominio3P As Object
            Public Property ClassDominio4P As Object
            Public Property Classificacao1P As Object
            Public Property Classificacao2P As Object
            Public Property Classificacao3P As Object
            Public Property Classificacao4P As Object
            Public Property Disciplina As Object
            Public Property Dominio As Object
            Public Property FaltasI As Object
            Public Property FaltasJ As Object
            Public Property Nota1P As Object
            Public Property Nota2P As Object
            Public Property Nota3P As Object
            Public Property Nota4P As Object
            Public Property Parametro As Object
            Public Property Sintese1P As Object
            Public Property Sintese2P As Object
            Public Property Sintese3P As Object
            Public Property Sintese4P As Object
        End Class
    End Class

End Namespace
