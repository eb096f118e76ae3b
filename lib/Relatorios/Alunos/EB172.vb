' Layout family Relatorios.Alunos.EB172: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB172

    ''' <summary>
    ''' Ano1, Ano2, Ano10, Ano11 and TotalHoras are strings, so any numbers in them are held as
    ''' text; Disciplina is Object.
    ''' </summary>
    Public Class Formula

        Public Property Ano1 As String
        Public Property Ano2 As String
        Public Property Ano10 As String
        Public Property Ano11 As String
        Public Property Disciplina As Object
        Public Property TotalHoras As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB172"
            DocumentName = "EB172"
        End Sub

        ''' <summary>
        ''' Passes its seven arguments to Conteudo.Recebe one by one, in parameter order, each under
        ''' a key spelled like its parameter. Only nome is Object; the other six are strings.
        ''' </summary>
        Public Sub New(valor1 As String, nomeTurma As String, nome As Object, anoLectivo As String, valor5 As String, valor6 As String, anosLectivos As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeTurma", nomeTurma)
            Global.Relatorios.Conteudo.Recebe(Me, "nome", nome)
            Global.Relatorios.Conteudo.Recebe(Me, "anoLectivo", anoLectivo)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "anosLectivos", anosLectivos)
        End Sub

        ''' <summary>
        ''' Takes one Formula per call, so adding several items needs one call each.
        ''' </summary>
        Public Sub AddSource(formula As Global.Relatorios.Alunos.EB172.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formula", formula)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
