Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class MatriculaService

        ''' <summary>The school years (grades) of the students of a class: each enrolment's year in the class, else the class's year.</summary>
        Public Shared Function DaNiveisDaTurma(pkTurma As Integer) As List(Of Integer)
            Dim l = Db.Ints("SELECT DISTINCT coalesce(m.fk_anonaturma, t.fk_ano) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                            "WHERE m.fk_turma = @t AND coalesce(m.fk_anonaturma, t.fk_ano) IS NOT NULL ORDER BY 1", "t", pkTurma)
            If l.Count = 0 Then l = Db.Ints("SELECT fk_ano FROM turma WHERE pk_turma = @t AND fk_ano IS NOT NULL", "t", pkTurma)
            Return l
        End Function

        ''' <summary>The student's enrolment in a class of the school year given (the latest); 0 when none.</summary>
        Public Function GetPKMatricula(pkAluno As Integer, anoLectivo As Integer) As Integer
            Return Db.Int("SELECT m.pk_matricula FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "WHERE m.fk_aluno = @a AND t.anolectivo = @l ORDER BY m.pk_matricula DESC LIMIT 1", "a", pkAluno, "l", anoLectivo)
        End Function

        ''' <summary>The guardian named in an enrolment.</summary>
        Public Function DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula As Integer) As DTOEncEducacao
            Return DaDadosEncarregadoEducacao(Db.Int("SELECT coalesce(fk_encarregadoeducacao, 0) FROM matricula WHERE pk_matricula = @m", "m", pkMatricula))
        End Function

        ''' <summary>The last class (latest school year) in which the student was enrolled in the school year (grade) given; 0 when none.</summary>
        Public Shared Function GetUltimaTurmaAlunoAnoEscolar(pkAluno As Integer, pkAnoEscolar As Integer) As Integer
            Return Db.Int("SELECT t.pk_turma FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "WHERE m.fk_aluno = @a AND coalesce(m.fk_anonaturma, t.fk_ano) = @y ORDER BY t.anolectivo DESC, m.pk_matricula DESC LIMIT 1", "a", pkAluno, "y", pkAnoEscolar)
        End Function

        ''' <summary>The school year (grade, nomeanoescolar) of an enrolment: its year in the class, else the class's year.</summary>
        Public Function DaNivelDaMatricula(pkMatricula As Integer) As Integer
            Return Db.Int("SELECT coalesce(m.fk_anonaturma, t.fk_ano) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.pk_matricula = @m", "m", pkMatricula)
        End Function

    End Class

    Partial Public Class UtilService

        ''' <summary>The identification records of the students given, by student key.</summary>
        Public Shared Function DaIdentAlunos(pksAluno As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno)
            Dim dc As New Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno)
            For Each pk In Db.Ints("SELECT pk_identaluno FROM identaluno WHERE pk_identaluno = ANY(@a)", "a", Db.Arr(pksAluno))
                dc(pk) = New InovarDal.DALIDENT.IdentAluno(pk)
            Next
            Return dc
        End Function

        ''' <summary>The names of the students given, by student key.</summary>
        Public Shared Function HashNomesAlunos(pksAluno As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT pk_identaluno, coalesce(nome, '') AS nome FROM identaluno WHERE pk_identaluno = ANY(@a)", "a", Db.Arr(pksAluno)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_identaluno"), Function(r) Db.Str(r, "nome"))
        End Function

        ''' <summary>The process number (Item1) and name (Item2) of the students given, by student key.</summary>
        Public Shared Function HashProcessosENomesAlunos(pksAluno As IEnumerable(Of Integer)) As Dictionary(Of Integer, Tuple(Of Integer, String))
            Return Db.Q("SELECT pk_identaluno, coalesce(numeroprocesso, 0) AS numeroprocesso, coalesce(nome, '') AS nome FROM identaluno WHERE pk_identaluno = ANY(@a)", "a", Db.Arr(pksAluno)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_identaluno"), Function(r) Tuple.Create(Db.I(r, "numeroprocesso"), Db.Str(r, "nome")))
        End Function

        ''' <summary>The application that serves a teaching modality: regular teaching is the basic school's, the others the vocational one's.</summary>
        Public Shared Function GetAppItemFromModalidade(modalidade As ModalidadeDeEnsino) As InovarMais.Core.Shared.AppItem
            Select Case modalidade
                Case ModalidadeDeEnsino.Profissional, ModalidadeDeEnsino.EFA
                    Return InovarMais.Core.Shared.AppItem.Profissional
                Case Else
                    Return InovarMais.Core.Shared.AppItem.EnsinoBasico
            End Select
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>The enrolment situations of a student who is (or was, to the end) attending: active, attended, optional attendance, conditional.</summary>
        Public Function GetSituacoesMatriculado() As Integer()
            Return {CInt(EnsinoBasico.SituacaoMatricula.Ativo), CInt(EnsinoBasico.SituacaoMatricula.Frequentado),
                    CInt(EnsinoBasico.SituacaoMatricula.AssistenciaFacultativa), CInt(EnsinoBasico.SituacaoMatricula.Condicional)}
        End Function

        ''' <summary>A whole number written in Portuguese words ("catorze").</summary>
        Public Function PorExtenso2(numero As Integer) As String
            Return New InovarProfissionalDAL.DAL.UtilService().PorExtenso2(numero)
        End Function

        ''' <summary>A grade or other value written in Portuguese words: "catorze" or, with decimals, "catorze vírgula cinco".</summary>
        Public Function PorExtenso(valor As Object) As String
            Dim txt = If(valor Is Nothing OrElse IsDBNull(valor), "", CStr(valor).Trim())
            If txt = "" Then Return ""
            Dim d As Decimal
            If Not Decimal.TryParse(txt.Replace(",", "."), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, d) Then Return txt
            Dim inteiro = CInt(Math.Truncate(d))
            Dim res = PorExtenso2(inteiro)
            Dim partes = d.ToString(Globalization.CultureInfo.InvariantCulture).Split("."c)
            If partes.Length > 1 Then
                Dim decimais = partes(1).TrimEnd("0"c)
                If decimais <> "" Then
                    res &= " vírgula " & If(decimais.StartsWith("0"), String.Join(" ", decimais.TakeWhile(Function(c) c = "0"c).Select(Function(c) "zero")) & " ", "") & PorExtenso2(CInt(decimais))
                End If
            End If
            Return res
        End Function

        ''' <summary>A parish (table freguesias_misi) by its code.</summary>
        Public Function DaFreguesia(codigo As String) As DTOFreguesia
            Dim dto As New DTOFreguesia With {.Codigo = codigo}
            If Val(codigo) = 0 Then Return dto
            Dim o = Db.S("SELECT freguesia FROM freguesias_misi WHERE pk_freguesiasmisi = @c", "c", CInt(Val(codigo)))
            dto.Freguesia = If(o Is Nothing, "", CStr(o))
            Return dto
        End Function

        ''' <summary>A municipality (table concelhos_misi) by its code.</summary>
        Public Function DaConcelho(codigo As String) As DTOConcelho
            Dim dto As New DTOConcelho With {.Codigo = codigo}
            If Val(codigo) = 0 Then Return dto
            Dim o = Db.S("SELECT concelho FROM concelhos_misi WHERE pk_concelhosmisi = @c", "c", CInt(Val(codigo)))
            dto.Concelho = If(o Is Nothing, "", CStr(o))
            Return dto
        End Function

    End Class

    Partial Public Class DTOFreguesia
        Public Property Codigo As String = ""
        Public Property Freguesia As String = ""
    End Class

    Partial Public Class DTOConcelho
        Public Property Codigo As String = ""
        Public Property Concelho As String = ""
    End Class

End Namespace
