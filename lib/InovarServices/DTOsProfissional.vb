Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>A subject offered to a class.</summary>
    Partial Public Class DTODisciplinasTurma
        Public Property Pk_Disciplina As Integer
        Public Property Pk_OfertaCurricular As Integer
        Public Property NomeExtenso As String
        Public Property NomeAbreviado As String
        Public Property Ordem As Integer
        Public Property ID_ComponenteFormacao As Integer
        Public Property CargaHoraria As Double
        Public Property Codigo As String
        Public Property Pk_MatrizCurricular As Integer
        Public Property Ano As Integer
        Public Property Componente As String

        Public Sub New()
        End Sub

        Public Sub New(pkDisciplina As Integer, nomeExtenso As String, pkOfertaCurricular As Integer, ordem As Integer, cargaHoraria As Double, nomeAbreviado As String,
                       codigo As String, pkMatrizCurricular As Integer, ano As Integer, componente As String, idComponenteFormacao As Integer)
            Me.Pk_Disciplina = pkDisciplina : Me.NomeExtenso = nomeExtenso : Me.Pk_OfertaCurricular = pkOfertaCurricular : Me.Ordem = ordem
            Me.CargaHoraria = cargaHoraria : Me.NomeAbreviado = nomeAbreviado : Me.Codigo = codigo : Me.Pk_MatrizCurricular = pkMatrizCurricular
            Me.Ano = ano : Me.Componente = componente : Me.ID_ComponenteFormacao = idComponenteFormacao
        End Sub
    End Class

    ''' <summary>A student of a class, as listed for the class director.</summary>
    Partial Public Class DTOListaAlunosDirectorTurma
        Public Property IDMatricula As Integer
        Public Property FK_Aluno As Integer
        Public Property Processo As Integer
        Public Property NomeAluno As String
        Public Property NumOrdem As Integer
    End Class

    ''' <summary>A company placement (FCT) of a student.</summary>
    Partial Public Class DTOAlunosFCTEstagio
        Public Property _PKMatriculaAlunoFCTEstagio As Integer
        Public Property _FKMatriculaAlunoFCT As Integer
        Public Property _FKEmpresa As Integer
        Public Property _NomeEmpresa As String
    End Class

    ''' <summary>A student of a class with the situation of the enrolment.</summary>
    Partial Public Class DTOAlunoTurma_InovarAlunos
        Public Property _IDMatricula As Integer
        Public Property _FKAluno As Integer
        Public Property _Processo As Integer
        Public Property _NomeAluno As String = ""
        Public Property _NumOrdem As Integer
        Public Property _Idade As Integer
        Public Property _SituacaoMatricula As String = ""
        Public Property _DataSituacaoMatricula As String = ""
    End Class

    ''' <summary>A student with a final project (PAP).</summary>
    Partial Public Class DTOAlunosPAP
        Public Property PK_MatriculaAlunoPAP As Integer
        Public Property Processo As Integer
        Public Property Nome As String = ""
        Public Property Projecto As String = ""
        Public Property OrientadorReduzido As String = ""
        Public Property Nota_PAP As Double
        Public Property Data_Nota As String = ""
    End Class

    ''' <summary>A student in work placement (FCT) with the placements.</summary>
    Partial Public Class DTOAlunosFCT
        Public Property PK_MatriculaAlunoFCT As Integer
        Public Property FK_Aluno As Integer
        Public Property Processo As Integer
        Public Property Nome As String = ""
        Public Property _Estagio As New List(Of DTOAlunosFCTEstagio)
    End Class

    ''' <summary>A member of the jury of a final project (PAP) and the grade given.</summary>
    Partial Public Class DTOJuriPAP
        Public Property NomeJuri As String
        Public Property Nota_Juri As String
    End Class

    ''' <summary>A subject of a make-up exam season, with the keys of the subjects of that name.</summary>
    Partial Public Class DTODisciplinaEpocaRecuperacao
        Public Property _NomeDisciplina As String
        Public Property _LPKsDisciplina As New List(Of Integer)
    End Class

    ''' <summary>A subject of a course with its hours in each curricular year.</summary>
    Partial Public Class DTODisciplinasCurso
        Public Property Fk_Disciplina As Integer
        Public Property IDDisciplina As Integer
        Public Property IDMatrizCurricular As Integer
        Public Property IDModulo As Integer
        Public Property NomeExtenso As String
        Public Property Horas1Ano As Double
        Public Property Horas2Ano As Double
        Public Property Horas3Ano As Double
        Public Property HorasTotal As Double
    End Class

    ''' <summary>A course offer: its three classes and their school years.</summary>
    Partial Public Class DTOCursosOferecidos
        Public Property PK_Turma1 As Integer
        Public Property PK_Turma2 As Integer
        Public Property PK_Turma3 As Integer
        Public Property Ano1Texto As String
        Public Property Ano2Texto As String
        Public Property Ano3Texto As String
        Public Property NomeCurso As String
        ''' <summary>The course and its years, as "Course (2021/2024)".</summary>
        Public Property NomeCursoInicioFim As String

        ''' <summary>What a course list shows (the tipo argument of PreencheCursosDisponiveis): Turma lists every offer with its classes, whatever its years.</summary>
        Public Enum ShowEnum
            Turma = 2
        End Enum
    End Class

    ''' <summary>A professional class.</summary>
    Partial Public Class DTOTurmas
        Public Property PK_Turma As Integer
        Public Property Nome_Turma As String
        Public Property Ano_Turma As String
        Public Property _FKAnoTurma As Integer
    End Class

    ''' <summary>A lesson summary given by a class director or course director (cargo hours).</summary>
    Partial Public Class DTOSumarioDTurmaDCurso
        Public Property FK_Professor As Integer
        Public Property FK_Turma As Integer
        Public Property Data As Date
        Public Property Tempos As Integer
        Public Property Cargo As String
        Public Property TipoSumario As String
    End Class

    ''' <summary>A make-up exam season.</summary>
    Partial Public Class DTOEpocasRecuperacao
        Public Property PK_EpocaRecuperacao As Integer
        Public Property Nome_Epoca As String
    End Class

    ''' <summary>A document attached to a lesson summary or minutes.</summary>
    Partial Public Class DTODocumentosSumario
        Public Property Descricao_Documento As String
    End Class

    ''' <summary>A student of a make-up exam and the result.</summary>
    Partial Public Class DTOAlunosProvaRecuperacao
        Public Property FK_Aluno As Integer
        Public Property FK_Turma As Integer
        Public Property FK_LinhaMatriculaModulo As Integer
        Public Property Processo As Integer
        Public Property Nome As String
        Public Property Turma As String
        Public Property Nota As String
        Public Property Data As Date?
    End Class

    ''' <summary>A module of a subject of a student, with the grade.</summary>
    Partial Public Class DTOMatriculaDeAlunoEmModulo
        Public Property PK_LinhaMatriculaModulo As Integer
        Public Property Modulo As String
        Public Property Nota As String
        Public Property DataNota As String
    End Class

    ''' <summary>A subject of a student's qualification (certificate).</summary>
    Partial Public Class DTODisciplinasHabilitacoes
        Public Property PK_LinhaMatricula As Integer
        Public Property Pk_OfertaCurricular As Integer
        Public Property Pk_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property Nota As String
        Public Property _FKComponenteFormacao As Integer
        ''' <summary>The final grade as a number (0 when the grade is no number).</summary>
        Public Property ClassificacaoFinal As Double
    End Class

    ''' <summary>A student of a teacher's subject.</summary>
    Partial Public Class DTOAlunosDaDisciplinaDoProfessor
        Public Property Processo As Integer
        Public Property Nome As String
        Public Property IDMatricula As Integer
    End Class

End Namespace

Namespace InovarServices.GLOBAL_.DALDTOsProfissional

    ''' <summary>An entry of the grade history of a student's module.</summary>
    Partial Public Class DTOLinhaMatricModHistorico
        Public Property _FKLinhaMatriculaModulo As Integer
        Public Property _Nota As Double
        Public Property NotaObs As String
        Public Property _DataNota As Date
        Public Property _DataCriacaoRegisto As Date
    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>A teacher of the classes chosen.</summary>
    Partial Public Class DTOProfessores
        Public Property PK_Professor As Integer
        Public Property Nome As String
        ''' <summary>The weekday on which the class director receives the guardians ("Segunda-feira"...).</summary>
        Public Property DiaAtendimentoTexto As String = ""
        Public Property HoraAtendimento As String = ""
    End Class

    ''' <summary>A student's address of residence with its parish and county.</summary>
    Public Class DTOResidenciaAluno
        Public Property Morada As String = ""
        Public Property CodigoPostal As String = ""
        Public Property Localidade As String = ""
        Public Property Freguesia As String = ""
        Public Property Concelho As String = ""
    End Class

    Partial Public Class DTOMoradaNaturalidadeAluno
        ''' <summary>The residence (address, postal code, parish and county).</summary>
        Public Property Residencia As New DTOResidenciaAluno
    End Class

    ''' <summary>A summary of a non-teaching activity (cargo) of a teacher.</summary>
    Partial Public Class DTOSumariosActividadesNaoLectivas
        Public Property FK_Professor As Integer
        Public Property FK_Turma As Integer
        Public Property FK_ActividadeNaoLectiva As Integer
        Public Property DataSumario As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
    End Class

End Namespace

Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>The dates of the work placement (FCT) grades of the student in the course's three curricular years (dd-MM-yyyy, "" when none).</summary>
    Partial Public Class DTOAlunoParaAvaliacaoFCT

        Public ReadOnly Property Data_1Ano As String
            Get
                Return DataFCTAno(1)
            End Get
        End Property

        Public ReadOnly Property Data_2Ano As String
            Get
                Return DataFCTAno(2)
            End Get
        End Property

        Public ReadOnly Property Data_3Ano As String
            Get
                Return DataFCTAno(3)
            End Get
        End Property

        ''' <summary>The grade date of the student's placement in the class of the curricular year (the course offer of the placement given, when known).</summary>
        Private Function DataFCTAno(ano As Integer) As String
            Dim o = InovarProfissionalDAL.DAL.DbProfissional.PS(
                "SELECT f.dataclassificacao FROM matriculaalunofct f JOIN turma t ON t.pk_turma = f.fk_turma JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano " &
                "WHERE f.fk_aluno = @a AND a.ordem = @n AND f.dataclassificacao IS NOT NULL AND (@f = 0 OR t.numeroofertacurso IS NOT DISTINCT FROM " &
                "(SELECT t2.numeroofertacurso FROM matriculaalunofct f2 JOIN turma t2 ON t2.pk_turma = f2.fk_turma WHERE f2.pk_matriculaalunofct = @f)) " &
                "ORDER BY f.dataclassificacao DESC LIMIT 1", "a", FK_Aluno, "n", ano, "f", PK_MatriculaAlunoFCT)
            Return If(o Is Nothing, "", CDate(o).ToString("dd-MM-yyyy"))
        End Function

    End Class

End Namespace
