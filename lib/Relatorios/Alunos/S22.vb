' Layout family Relatorios.Alunos.S22: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.S22

    ''' <summary>
    ''' Carries one pupil's record into the S22 report. Formula holds identity, address, parent and
    ''' guardian fields, a photo, observations and transfer rows. Relatorio receives the Formula
    ''' through SetToReport and can also take a valor1 string at construction. Every value reaches
    ''' the report through Relatorios.Conteudo.Recebe, keyed by the name of the parameter that
    ''' carried it.
    ''' </summary>
    Public Class Formula

        Public Property ArqIdent As String
        Public Property CodigoPostal As String
        Public Property Concelho As String
        ''' <summary>
        ''' Not initialised, so it stays Nothing until a caller assigns a list. The same holds for
        ''' Transferencias.
        ''' </summary>
        Public Property Dados_ As System.Collections.Generic.List(Of Global.Relatorios.Alunos.S22.Formula.Dados)
        Public Property DataBI As String
        Public Property DataNascimento As String
        Public Property EncEduc As String
        Public Property Foto As Object
        Public Property Freguesia As String
        Public Property IsSemDados As Boolean
        Public Property Mae_Aluno As String
        Public Property Morada As String
        Public Property Nome As String
        Public Property Num_Processo As Integer
        Public Property NumBI As String
        Public Property Observacoes As String
        Public Property Pai_Aluno As String
        Public Property Telefone As String
        Public Property Transferencias As System.Collections.Generic.List(Of Global.Relatorios.Alunos.S22.Formula.Transferencia)

        Public Class Dados
        End Class

        Public Class Transferencia

            Public Property Data As String
            Public Property Para As String
            Public Property Processo As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S22"
            DocumentName = "S22"
        End Sub

        ''' <summary>
        ''' Me.New() must come first, as the language requires, so that Name and DocumentName are
        ''' set before valor1 is handed over.
        ''' </summary>
        Public Sub New(valor1 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport(dados As Global.Relatorios.Alunos.S22.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "dados", dados)
        End Sub
    End Class

End Namespace
