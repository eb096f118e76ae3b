Namespace InovarServices.DALDTOs

    ''' <summary>A student's guardian (table encarregadoeducacao), with the parts of the postal code.</summary>
    Partial Public Class DTOEncEducacao
        Public Property PK_EncarregadoEducacao As Integer
        Public Property Nome As String = ""
        Public Property Residencia As String = ""
        Public Property Telefone As String = ""
        Public Property Telemovel As String = ""
        Public Property Email As String = ""
        Public Property NIF As Integer
        Public Property Tipo As Integer
        Public Property CP4 As String = ""
        Public Property CP3 As String = ""
        Public Property Localidade As String = ""
    End Class

    ''' <summary>A student enrolled in a class (row of DaListaAlunosTurma).</summary>
    Partial Public Class DTOAlunoDaTurmaEDisciplina
        Public Property PK_Aluno As Integer
        Public Property FK_Matricula As Integer
        Public Property FK_Turma As Integer
        Public Property NomeAluno As String = ""
        Public Property NumeroAluno As Integer
        Public Property NumeroProcesso As Integer
        Public Property FK_SituacaoMatricula As Integer
        Public Property SituacaoMatricula As String = ""
    End Class

    ''' <summary>A subject taught in a class (its curricular offer).</summary>
    Partial Public Class DTODisciplinasTurma
        Public Property FK_Disciplina As Integer
        Public Property FK_OfertaCurricular As Integer
        Public Property Nome As String = ""
        Public Property Abreviatura As String = ""
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Public Property EnsinoArticulado As Boolean
        Public Property Ordem As Integer
    End Class

    ''' <summary>A subject (table disciplina) as the grade sheets list it.</summary>
    Partial Public Class DTODisciplina
        Public Property PK_Disciplina As Integer
        Public Property FK_OfertaCurricular As Integer
        Public Property Nome As String = ""
        Public Property NomeReduzido As String = ""
        Public Property Abreviatura As String = ""
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Public Property Ordem As Integer
    End Class

    ''' <summary>A teacher (table professor).</summary>
    Partial Public Class DTOProfessores
        Public Property NomeReduzido As String = ""
    End Class

    ''' <summary>A student of a class to whom a letter or e-mail about absences can be sent.</summary>
    Partial Public Class DTOAlunoTurmaParaEmail
        Public Property FK_Aluno As Integer
        Public Property IDMatricula As Integer
        Public Property PK_Turma As Integer
        Public Property NomeAluno As String = ""
        Public Property Numero As Integer
        Public Property EmailEncarregado As String = ""
        Public Property NomeEncarregado As String = ""
        Public Property Observacoes As String = ""
        Public Property Selected As Boolean
    End Class

    ''' <summary>A subject (and group of students) in which a teacher gives individual support lessons.</summary>
    Partial Public Class DTODisciplinaAnoApoioIndividual
        Public Property idDisciplina As Integer
        Public Property disciplina As String = ""
        Public Property grupo As String = ""
        Public Property idCurso As Integer
        Public Property ModalidadeEnsino As ModalidadeDeEnsino = ModalidadeDeEnsino.Regular

        Public Sub New()
        End Sub

        Public Sub New(idDisciplina As Integer, disciplina As String, grupo As String, idCurso As Integer)
            Me.idDisciplina = idDisciplina
            Me.disciplina = disciplina
            Me.grupo = grupo
            Me.idCurso = idCurso
        End Sub
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>Situation of an enrolment: the keys of table situacaomatricula.</summary>
    Public Enum SituacaoMatricula
        Ativo = 1
        Confirmada = 1
        Transferido = 2
        Anulado = 3
        Frequentado = 4
        Concluido = 4
        AssistenciaFacultativa = 6
        Condicional = 8
    End Enum

End Namespace
