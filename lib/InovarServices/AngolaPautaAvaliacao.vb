Namespace InovarServices.Angola

    Partial Public Class AlunoAvaliar
        ''' <summary>The pupil's process number (the same as NumeroProcesso).</summary>
        Public ReadOnly Property Processo As Integer
            Get
                Return NumeroProcesso
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The exam record (pauta de avaliação) of an Angolan class: the students of the class (those
    ''' enrolled in it, by their number), each with the evaluation of every subject as
    ''' Avaliacao.AvaliacaoDisciplina (exam, final and annual grades).
    ''' </summary>
    Public Class PautaAvaliacao

        Public Function Listar(idTurma As Integer, periodo As Integer) As List(Of AlunoAvaliar)
            Dim res As New List(Of AlunoAvaliar)
            Dim ano = Db.Int("SELECT coalesce(anolectivo, 0) FROM turma WHERE pk_turma = @t", "t", idTurma)
            Dim aval As New AvaliacaoPorAluno()
            For Each r As DataRow In AN_1.AlunosTurma(idTurma).Rows
                Dim a = aval.GetAluno(Db.I(r, "fk_aluno"), ano, idTurma)
                Dim notas = a.Disciplinas.Select(Function(d) Avaliacao.AvaliacaoDisciplina.De(d)).Cast(Of DisciplinaAvaliar)().ToList()
                a.Disciplinas.Clear()
                a.Disciplinas.AddRange(notas)
                res.Add(a)
            Next
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.Angola.Avaliacao

    Partial Public Class AvaliacaoDisciplina

        ''' <summary>A copy of a subject's evaluation.</summary>
        Public Shared Function De(d As DisciplinaAvaliar) As AvaliacaoDisciplina
            Dim x As New AvaliacaoDisciplina
            For Each p In GetType(DisciplinaAvaliar).GetProperties()
                If p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then p.SetValue(x, p.GetValue(d))
            Next
            Return x
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>
    ''' The evaluation record of a pupil in a term (AO28 family): one row per subject of the class,
    ''' with the term grade, the final grade at the end of the year, absences, syntheses and the
    ''' pupil's data (the same record as EB003), and for Angolan classes the components of the
    ''' term (MAC, CPP, CT) and of the year (CPE, CF, CAP).
    ''' </summary>
    Partial Public Class AO28

        ''' <summary>The record of the term (decimais: grades with one decimal; isFinal: with the final grades).</summary>
        Public Function Listar(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean,
                               mostraTodasDisciplinas As Boolean, decimais As Boolean, isFinal As Boolean, comAlineas As Boolean) As DataTable
            Return Ficha(pkMatricula, periodo, pkTurma, calculaAulasPelosSumarios, comParametros, mostraTodasDisciplinas, decimais, isFinal OrElse periodo >= 3, comAlineas, False)
        End Function

        ''' <summary>The record under the 2021 rules: for Angola, with the components of the term.</summary>
        Public Function Listar2021(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean,
                                   mostraTodasDisciplinas As Boolean, isAngola As Boolean, is3Trimestre As Boolean, comAlineas As Boolean, anosComExame As Boolean) As DataTable
            Return Ficha(pkMatricula, periodo, pkTurma, calculaAulasPelosSumarios, comParametros, mostraTodasDisciplinas, isAngola, is3Trimestre OrElse periodo >= 3, comAlineas, isAngola)
        End Function

        ''' <summary>The final record of the year under the 2021 rules (final grades always).</summary>
        Public Function ListarF2021(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean,
                                    mostraTodasDisciplinas As Boolean, isAngola As Boolean, is3Trimestre As Boolean, comAlineas As Boolean) As DataTable
            Return Ficha(pkMatricula, periodo, pkTurma, calculaAulasPelosSumarios, comParametros, mostraTodasDisciplinas, isAngola, True, comAlineas, isAngola)
        End Function

        Private Function Ficha(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, aulasPelosSumarios As Boolean, comParametros As Boolean,
                               todas As Boolean, decimais As Boolean, comCF As Boolean, comAlineas As Boolean, componentesAngola As Boolean) As DataTable
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, False)
            o.ComParametros = comParametros : o.AulasPelosSumarios = aulasPelosSumarios : o.ComAlineas = comAlineas
            o.ComCF = comCF : o.SoComAvaliacao = Not todas
            Dim dt = FichaAluno.Ficha(o)
            FichaAluno.FormataNotas(dt, decimais)
            If Not componentesAngola Then Return dt
            For Each c In {"MAC", "CPP", "CT", "CPE", "CAP", "MF"}
                If Not dt.Columns.Contains(c) Then dt.Columns.Add(c, GetType(String))
            Next
            Dim idAluno = Db.Int("SELECT coalesce(fk_aluno, 0) FROM matricula WHERE pk_matricula = @m", "m", pkMatricula)
            Dim ano = Db.Int("SELECT coalesce(anolectivo, 0) FROM turma WHERE pk_turma = @t", "t", o.PkTurma)
            Dim a = New Angola.AvaliacaoPorAluno().GetAluno(idAluno, ano, o.PkTurma)
            Dim p = Math.Max(1, Math.Min(3, periodo))
            For Each r As DataRow In dt.Rows
                Dim d = a.Disciplinas.Find(Function(x) x.DisciplinaId = CInt(r("PK_Disciplina")))
                If d Is Nothing Then Continue For
                r("MAC") = CStr({d.MAC1, d.MAC2, d.MAC3}(p - 1)) : r("CPP") = CStr({d.CPP1, d.CPP2, d.CPP3}(p - 1)) : r("CT") = CStr({d.CT1, d.CT2, d.CT3}(p - 1))
                If comCF Then r("CPE") = CStr(d.CPE) : r("CAP") = CStr(d.CAP) : r("MF") = CStr(d.MF)
            Next
            Return dt
        End Function

    End Class

End Namespace
