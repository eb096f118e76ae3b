Namespace InovarServices.EnsinoBasico

    ''' <summary>Support activities (apoios) and their seasons.</summary>
    Partial Public Class ApoiosService
    End Class

    ''' <summary>Curricula: the year groups and years of the school (new layout).</summary>
    Partial Public Class CurriculosServiceNovoLayout
    End Class

    ''' <summary>The evaluation parameters of the enrolments.</summary>
    Partial Public Class ParametroAvaliacaoService
    End Class

    ''' <summary>The logos of the reports (new layout).</summary>
    Partial Public Class ImagensServiceNovoLayout
    End Class

    ''' <summary>Timetables of the classes.</summary>
    Partial Public Class HorariosService
    End Class

    ''' <summary>School years (new layout).</summary>
    Partial Public Class AnoLectivoServiceNovoLayout
    End Class

    ''' <summary>Teachers.</summary>
    Partial Public Class DocenteService
    End Class

    ''' <summary>Lesson summaries.</summary>
    Partial Public Class SumariosService
    End Class

    ''' <summary>The log of the prints.</summary>
    Partial Public Class LogService
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Vocacional

    ''' <summary>Courses of the vocational teaching.</summary>
    Partial Public Class CursoService
    End Class

    ''' <summary>Enrolments of the vocational teaching.</summary>
    Partial Public Class MatriculaService
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>Helpers shared by the prints.</summary>
    Partial Public Class Helper
    End Class

    ''' <summary>Behaviour grades print (EB113).</summary>
    Partial Public Class EB113

        ''' <summary>A behaviour grade of a class: its value and text.</summary>
        Partial Public Class Grau
            Public Property Grau As Integer
            Public Property Descricao As String = ""
            Public Property IdTurma As Integer

            Public Sub New()
            End Sub

            Public Sub New(grau As Integer, descricao As String, idTurma As Integer)
                Me.Grau = grau
                Me.Descricao = descricao
                Me.IdTurma = idTurma
            End Sub
        End Class

    End Class

    ''' <summary>Subjects of the AEC teachers print (EB216).</summary>
    Partial Public Class EB216

        ''' <summary>A subject of the curricular enrichment activities (AEC).</summary>
        Partial Public Class Disciplinas
            Public Property Pk_Disciplina As Integer
            Public Property NomeExtenso As String = ""
        End Class

        ''' <summary>The AEC subjects (disciplina.aec) that the teacher teaches in classes of the school year.</summary>
        Public Function GetDisciplinasDoProfessorAEC(idProfessor As Integer, anoLectivo As Integer) As List(Of Disciplinas)
            Return Db.Q("SELECT DISTINCT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nomeextenso FROM ligacaoprofessorturma l " &
                        "JOIN turma t ON t.pk_turma = l.fk_turma JOIN disciplina d ON d.pk_disciplina = l.fk_disciplina " &
                        "WHERE l.fk_professor = @p AND t.anolectivo = @a AND d.aec ORDER BY 2", "p", idProfessor, "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New Disciplinas With {.Pk_Disciplina = Db.I(r, "pk_disciplina"), .NomeExtenso = Db.Str(r, "nomeextenso")}).ToList()
        End Function

    End Class

    ''' <summary>The evaluation parameters sub-report.</summary>
    Partial Public Class Sub_ParametroAvaliacao
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.ParametroAvaliacao

    Partial Public Class DTOParametroAvaliacaoNota
    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class AnoLetivoService
    End Class

    Partial Public Class ComportamentoAlunoService
    End Class

    Partial Public Class SalasService
    End Class

    Partial Public Class GestorSalasService
    End Class

    Partial Public Class CursoLivreService
    End Class

    Partial Public Class TransferenciaAlunosService
    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Profissional

    Partial Public Class ProfissionalProfessoresService
    End Class

    Partial Public Class ProfissionalTurmaService
    End Class

End Namespace

Namespace InovarServices

    Partial Public Class QRenovacaoService
    End Class

    Partial Public Class ConfigGruposDisciplinas
    End Class

End Namespace

Namespace InovarServices.InovarProfij

    Partial Public Class TurmasService
    End Class

End Namespace

Namespace InovarServices.EducacaoFormacaoAdultos

    Partial Public Class EFAService
    End Class

End Namespace

Namespace InovarServices.Municipios

    ''' <summary>The curricular enrichment activities (AEC) run with the municipality.</summary>
    Partial Public Class MunicipioAECService

        ''' <summary>A teacher of the AEC.</summary>
        Partial Public Class Professor
            Public Property IdProfessor As Integer
            Public Property Professor As String = ""
        End Class

    End Class

End Namespace

Namespace InovarServices.Angola

    Partial Public Class AngolaHelper
    End Class

End Namespace

Namespace InovarServices.PeriodosConfiguraveis

    Partial Public Class PeriodosLetivosConfiguraveisService
    End Class

End Namespace

Namespace InovarServices.Semestres

    Partial Public Class MomentosAvaliacaoHelper
    End Class

    Partial Public Class MomentosDeAvaliacaoHelper
    End Class

End Namespace

Namespace InovarProfissionalDAL.DALSASE

    Partial Public Class SASEService
    End Class

End Namespace
