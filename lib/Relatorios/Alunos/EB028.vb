' Layout Relatorios.Alunos.EB028: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB028
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB028"
            DocumentName = "EB028"
        End Sub

        ''' <summary>
        ''' Me.New() runs first, so the names are set before valor1 goes to Conteudo.Recebe.
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB028.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Accepts any Object and passes it to Conteudo.AcrescentaDados under the key "db".
        ''' </summary>
        Public Sub AddSubInjSource(db As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "db", db)
        End Sub

        Public Sub AddSubRecRows(db As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "db", db)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' Header data passed once, through the constructor, under the key "valor1".
        ''' CondFaltasRecuperadas is the only Boolean and defaults to False. Ano, CodPostal,
        ''' DiaSemana, DiretorTurma, EncEducacao, HoraAtendimento, Localidade, NomeAluno and Turma
        ''' are Object, and NumProcesso is a String here.
        ''' </summary>
        Public Class Construtor

            Public Property Ano As Object
            Public Property CargoAssinatura As String
            Public Property CodPostal As Object
            Public Property Concelho As String
            Public Property CondFaltasRecuperadas As Boolean
            Public Property DataDiretorTurma As String
            Public Property DataXaY As String
            Public Property DiaSemana As Object
            Public Property DiretorTurma As Object
            Public Property EncEducacao As Object
            Public Property HoraAtendimento As Object
            Public Property IDRelatorio As String
            Public Property LegendaTabelaFaltasInjustificadas As String
            Public Property LegendaTabelaFaltasRecuperadas As String
            Public Property Localidade As Object
            Public Property Morada As String
            Public Property NomeAluno As Object
            Public Property NumProcesso As String
            Public Property Observacoes As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
