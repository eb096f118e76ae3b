' Layout Relatorios.Alunos.EB209c: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Takes a tree instead of a flat row list. The constructor passes ctr, setToCabecalho passes
    ''' "cabecalho", and setToReport passes one Dados plus a dictionary of totals, all through
    ''' Recebe after Name and DocumentName are set to "EB209c".
    ''' </summary>
    Public Class EB209c
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB209c"
            DocumentName = "EB209c"
        End Sub

        Public Sub New(ctr As Global.Relatorios.Alunos.EB209c.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "ctr", ctr)
        End Sub

        Public Sub setToCabecalho(cabecalho As Global.Relatorios.Alunos.EB209c.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        ''' <summary>
        ''' Takes a single Dados, not a list, together with a Dictionary keyed by String. The
        ''' dictionary uses the default case-sensitive ordinal comparer, so "A" and "a" are separate
        ''' entries and a Nothing key cannot be added.
        ''' </summary>
        Public Sub setToReport(lDados As Global.Relatorios.Alunos.EB209c.Dados, totalByAcomodacao As System.Collections.Generic.Dictionary(Of String, Global.Relatorios.Alunos.EB209c.Totais))
            Global.Relatorios.Conteudo.Recebe(Me, "lDados", lDados)
            Global.Relatorios.Conteudo.Recebe(Me, "totalByAcomodacao", totalByAcomodacao)
        End Sub

        ''' <summary>
        ''' One accommodation entry carrying its own Totais under TotaisDisciplinas, which starts as
        ''' Nothing until assigned.
        ''' </summary>
        Public Class Acomodacao

            Public Property Acomodacao As Object
            Public Property TotaisDisciplinas As Global.Relatorios.Alunos.EB209c.Totais
        End Class

        Public Class Cabecalho

            Public Property Disciplina1 As Object
            Public Property Disciplina2 As Object
            Public Property Disciplina3 As Object
            Public Property Disciplina4 As Object
            Public Property Disciplina5 As Object
            Public Property Disciplina6 As Object
            Public Property Disciplina7 As Object
            Public Property Disciplina8 As Object
            Public Property Disciplina9 As Object
            Public Property Disciplina10 As Object
            Public Property Disciplina11 As Object
            Public Property Disciplina12 As Object
            Public Property Disciplina13 As Object
            Public Property Disciplina14 As Object
            Public Property Disciplina15 As Object
            Public Property Disciplina16 As Object
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' Root of the tree. Dados holds a list of DadosAcomodacoes, each holds a list of
        ''' Acomodacao, and each Acomodacao holds a Totais. Totais therefore appears at three
        ''' levels: overall, per group and per accommodation.
        ''' </summary>
        Public Class Dados

            ''' <summary>
            ''' Starts as an empty list, so callers can call Add at once on a new Dados without
            ''' creating it first.
            ''' </summary>
            Public Property Dados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209c.DadosAcomodacoes) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209c.DadosAcomodacoes)
            Public Property TotaisAgrupados As Global.Relatorios.Alunos.EB209c.Totais
        End Class

        Public Class DadosAcomodacoes

            ''' <summary>
            ''' Not initialised, unlike Dados.Dados. It stays Nothing until assigned, so calling Add
            ''' on a fresh DadosAcomodacoes throws NullReferenceException.
            ''' </summary>
            Public Property Acomodacoes As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209c.Acomodacao)
            Public Property Grupo As Object
            Public Property GrupoMedida As Object
            Public Property TotaisAgrupados As Global.Relatorios.Alunos.EB209c.Totais
        End Class

        ''' <summary>
        ''' Total is Integer and starts at 0, while the sixteen TotalAlunosDisciplina slots are
        ''' Object and start as Nothing. An unset count is therefore 0 in one member and Nothing in
        ''' the others.
        ''' </summary>
        Public Class Totais

            Public Property Total As Integer
            Public Property TotalAlunosDisciplina1 As Object
            Public Property TotalAlunosDisciplina2 As Object
            Public Property TotalAlunosDisciplina3 As Object
            Public Property TotalAlunosDisciplina4 As Object
            Public Property TotalAlunosDisciplina5 As Object
            Public Property TotalAlunosDisciplina6 As Object
            Public Property TotalAlunosDisciplina7 As Object
            Public Property TotalAlunosDisciplina8 As Object
            Public Property TotalAlunosDisciplina9 As Object
            Public Property TotalAlunosDisciplina10 As Object
            Public Property TotalAlunosDisciplina11 As Object
            Public Property TotalAlunosDisciplina12 As Object
            Public Property TotalAlunosDisciplina13 As Object
            Public Property TotalAlunosDisciplina14 As Object
            Public Property TotalAlunosDisciplina15 As Object
            Public Property TotalAlunosDisciplina16 As Object
        End Class
    End Class

End Namespace
