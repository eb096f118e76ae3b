Namespace InovarServices.DALDTOs

    ''' <summary>A student proposed for special education (a process of the SAGHAB screens).</summary>
    Partial Public Class DtoAlunoPropostoParaEnsinoEspecial
    End Class

    ''' <summary>A difficulty noted for a student.</summary>
    Partial Public Class dtoDificuldades
    End Class

    ''' <summary>A secondary-school subject grade of a student, with the colour it is shown in.</summary>
    Partial Public Class DTOHabilitacoesSecundarioNotasComCores
    End Class

    ''' <summary>A company that takes students for work placements.</summary>
    Partial Public Class DTOListaEmpresas
        Public Property PK_Empresa As Integer
        Public Property DesignacaoSocial As String = ""
        Public Property NIF As String = ""
        Public Property Morada As String = ""
        Public Property CP4 As String = ""
        Public Property CP3 As String = ""
        Public Property Localidade As String = ""
        Public Property Telefone As String = ""
        Public Property Email As String = ""
        Public Property CAE As String = ""
        Public Property ActividadePrincipal As String = ""
        Public Property NaturezaJuridica As String = ""
        Public Property RepresentanteEmpresa As String = ""
        Public Property CargoRepresentante As String = ""
        Public Property Observacoes As String = ""
    End Class

    ''' <summary>A season (época) of the support activities.</summary>
    Partial Public Class DtoEpocas
    End Class

    ''' <summary>A student in the print lists of the support activities.</summary>
    Partial Public Class DtoApoiosImpressoes
        Public Property pk_FichaApoio As Integer
        Public Property idAluno As Integer
        Public Property nomeAluno As String = ""
        Public Property id_Turma As Integer
        Public Property turma As String = ""
        Public Property ano As String = ""
        Public Property nomeDisciplina As String = ""
        Public Property grupo As String = ""
    End Class

    ''' <summary>A student of a class.</summary>
    Partial Public Class DTOAlunosTurma
        Public Property FK_Aluno As Integer
        Public Property FK_Matricula As Integer
        Public Property NumeroProcesso As Integer
        Public Property NomeAluno As String = ""
        Public Property NumeroOrdemTurma As Integer
        Public Property FK_SituacaoMatricula As Integer
        Public Property PK_EncEdc As Integer
    End Class

    ''' <summary>A subject line of the S6 print.</summary>
    Partial Public Class DTODisciplinaImpressaoS6
        Public Property NomeExtenso As String = ""
        Public Property Ingresso As Boolean
        Public Property DisciplinaSelecionada As Boolean
    End Class

    ''' <summary>A school of the grouping.</summary>
    Partial Public Class DTOEscolasAgrup
    End Class

    ''' <summary>A subject with a national exam.</summary>
    Partial Public Class DTODisciplinaParaExame
        Public Property Pk_Disciplina As Integer
        Public Property Fk_Tipo As Integer
        Public Property Ingresso As Boolean
        Public Property CIF As String = ""
        Public Property NotaFinal1F As String = ""
        Public Property NotaFinal2F As String = ""
    End Class

    ''' <summary>A subject of an adult education (EFA) class.</summary>
    Partial Public Class DTODisciplinasEFA
    End Class

    ''' <summary>A lesson time: its number and hours.</summary>
    Partial Public Class DTOTempoLectivoSimples
        Public Property Tempo As Integer
        Public Property HoraInicio As String = ""
        Public Property HoraTermo As String = ""
    End Class

    ''' <summary>A student of a class enrolled in a subject of a teacher.</summary>
    Partial Public Class DTOAlunosDaDisciplinaDoProfessor
        Public Property FK_Aluno As Integer
        Public Property FK_Matricula As Integer
        Public Property Processo As Integer
        Public Property NomeAluno As String = ""
    End Class

    ''' <summary>The guardian (encarregado de educação) of a student.</summary>
    Partial Public Class DTOEncEducacao
        Public Property Fk_CodigoPostal As Integer
        Public Property Fk_FormacaoProfissional As Integer
        Public Property Fk_Nacionalidade As Integer
        Public Property Fk_Naturalidade As Integer
        Public Property Fk_Profissao As Integer
        Public Property Fk_Provincia As Integer
        Public Property Fk_SituacaoEmprego As Integer
    End Class

    ''' <summary>An intermediate evaluation moment.</summary>
    Partial Public Class DTOMomentoAvalIntercalar
        Public Property _PKMomentoAvaliacao As Integer
        Public Property _DescricaoMomento As String = ""
        Public Property _DataInicio As Date
        Public Property _DataFim As Date
        Public Property _MomentoBasePeriodo As Integer
        Public Property _RegistoDeMomentoBasePeriodo As Boolean
        Public Property _RegistoDeMomentoBaseSemestre As Boolean
        Public Property _ListaMomentosAvalParaSelecAluno As New List(Of DTOMomentoAvalIntercalar)
    End Class

End Namespace
