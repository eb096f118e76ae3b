' Layout Relatorios.Alunos.EB209b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Same three-step flow as EB209a: the constructor passes ctr, setToCabecalho passes the header
    ''' under "hdr" and setToReport passes the rows under "dados", each through Recebe after Name
    ''' and DocumentName are set to "EB209b".
    ''' </summary>
    Public Class EB209b
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB209b"
            DocumentName = "EB209b"
        End Sub

        Public Sub New(ctr As Global.Relatorios.Alunos.EB209b.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "ctr", ctr)
        End Sub

        ''' <summary>
        ''' The key is "hdr", not "cabecalho", so anything matching on the key must use this exact
        ''' string.
        ''' </summary>
        Public Sub setToCabecalho(hdr As Global.Relatorios.Alunos.EB209b.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "hdr", hdr)
        End Sub

        ''' <summary>
        ''' The list is forwarded as given, so an empty list or Nothing reaches Recebe unchanged.
        ''' </summary>
        Public Sub setToReport(dados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209b.Dados))
            Global.Relatorios.Conteudo.Recebe(Me, "dados", dados)
        End Sub

        ''' <summary>
        ''' Sixteen numbered Aluno slots, Object and Nothing until set. Dados has the same sixteen
        ''' names, and keeping slot N of the header and of each row consistent is left to the
        ''' caller.
        ''' </summary>
        Public Class Cabecalho

            Public Property Aluno1 As Object
            Public Property Aluno2 As Object
            Public Property Aluno3 As Object
            Public Property Aluno4 As Object
            Public Property Aluno5 As Object
            Public Property Aluno6 As Object
            Public Property Aluno7 As Object
            Public Property Aluno8 As Object
            Public Property Aluno9 As Object
            Public Property Aluno10 As Object
            Public Property Aluno11 As Object
            Public Property Aluno12 As Object
            Public Property Aluno13 As Object
            Public Property Aluno14 As Object
            Public Property Aluno15 As Object
            Public Property Aluno16 As Object
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            ''' <summary>
            ''' Typed Object, unlike the three String members beside it, so it can hold any value or
            ''' Nothing.
            ''' </summary>
            Public Property NomeDisciplina As Object
            Public Property Turma As String
        End Class

        Public Class Dados

            Public Property Acomodacao As Object
            Public Property Aluno1 As Object
            Public Property Aluno2 As Object
            Public Property Aluno3 As Object
            Public Property Aluno4 As Object
            Public Property Aluno5 As Object
            Public Property Aluno6 As Object
            Public Property Aluno7 As Object
            Public Property Aluno8 As Object
            Public Property Aluno9 As Object
            Public Property Aluno10 As Object
            Public Property Aluno11 As Object
            Public Property Aluno12 As Object
            Public Property Aluno13 As Object
            Public Property Aluno14 As Object
            Public Property Aluno15 As Object
            Public Property Aluno16 As Object
            Public Property Grupo As Object
            Public Property GrupoMedida As Object
            ''' <summary>
            ''' Integer, so an unset Total is 0 while every Aluno slot in the row is Nothing.
            ''' </summary>
            Public Property Total As Integer
        End Class
    End Class

End Namespace
