Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>Data of the minutes of the pedagogical team meetings (EB111).</summary>
    Partial Public Class EB111

        ''' <summary>The classes that a pedagogical team meeting's minutes cover.</summary>
        Public Shared Function GetIdsTurmasEquipaPedagogica(pkEquipaPedagogicaActa As Integer) As List(Of Integer)
            Return Db.Ints("SELECT DISTINCT fk_turma FROM equipapedagogicaactasturma WHERE fk_equipapedagogicaactas = @a AND fk_turma IS NOT NULL ORDER BY fk_turma", "a", pkEquipaPedagogicaActa)
        End Function

        ''' <summary>The pedagogical team meeting minutes that cover a class, oldest first.</summary>
        Public Shared Function GetIdsEquipaPedagogicaAtasTurma(pkTurma As Integer) As List(Of Integer)
            Return Db.Ints("SELECT DISTINCT fk_equipapedagogicaactas FROM equipapedagogicaactasturma WHERE fk_turma = @t AND fk_equipapedagogicaactas IS NOT NULL ORDER BY fk_equipapedagogicaactas", "t", pkTurma)
        End Function

        ''' <summary>The files (agenda items) attached to a pedagogical team meeting's minutes.</summary>
        Public Shared Function GetIdsFicheirosEquipaPedActas(pkEquipaPedagogicaActas As Integer) As List(Of Integer)
            Return Db.Ints("SELECT fk_ficheirosequipapedagogicaactas FROM equipapedagogicaatasficheiro WHERE fk_equipapedagogicaata = @a AND fk_ficheirosequipapedagogicaactas IS NOT NULL " &
                           "ORDER BY pk_equipapedagogicaatasficheiro", "a", pkEquipaPedagogicaActas)
        End Function

        ''' <summary>The descriptions of the files given, by their number.</summary>
        Public Shared Function GetDescricaoFicheirosAta(pksFicheiro As IEnumerable(Of Integer)) As List(Of String)
            Return Db.Q("SELECT coalesce(descricao, '') AS descricao FROM ficheirosequipapedagogicaacta WHERE pk_ficheirosequipapedagogicaacta = ANY(@f) ORDER BY numero, pk_ficheirosequipapedagogicaacta",
                        "f", Db.Arr(pksFicheiro)).Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "descricao")).ToList()
        End Function

        ''' <summary>The names of the classes given ("5.º A, 5.º B") (Item1) and of their distinct courses (Item2).</summary>
        Public Shared Function DaNomeTurmasECursos(pksTurma As IEnumerable(Of Integer)) As Tuple(Of String, String)
            Dim ts As New TurmaService
            Dim ids = Db.Arr(pksTurma)
            Dim nomes = ids.Select(Function(t) ts.DaNomeTurmaComAno(t, True)).Where(Function(s) s <> "").ToList()
            Dim cursos = Db.Q("SELECT DISTINCT coalesce(c.nome, '') AS nome FROM turma t JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.pk_turma = ANY(@t) ORDER BY 1", "t", ids) _
                .Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "nome")).Where(Function(s) s <> "").ToList()
            Return Tuple.Create(String.Join(", ", nomes), String.Join(", ", cursos))
        End Function

    End Class

End Namespace

Namespace InovarServices

    ''' <summary>Whether a grade band counts as success or failure.</summary>
    Public Enum ClassesNotasTipoSucesso
        Insucesso = 0
        Sucesso = 1
        ASSUCESSO = Sucesso
        TODAS = 2
    End Enum

    Partial Public Class ClassesNotas

        ''' <summary>
        ''' The grades of the success bands (the third band on), of the failure bands (the first
        ''' two) or of all bands (TODAS), written one after the other with the separator given.
        ''' </summary>
        Public Shared Function GetGamaAsStringBySucesso(tipo As ClassesNotasTipoSucesso, classes As IEnumerable(Of ClassesNotas), separador As String) As String
            If classes Is Nothing Then Return ""
            Dim bandas = If(tipo = ClassesNotasTipoSucesso.TODAS, classes, If(tipo = ClassesNotasTipoSucesso.Sucesso, classes.Skip(2), classes.Take(2)))
            Return String.Join(separador, bandas.SelectMany(Function(c) c.Gama))
        End Function

        ''' <summary>The band's value on the grade scale (1 to 5 in basic education).</summary>
        Public Property Valor As Integer
        ''' <summary>True when the band's grades are positive.</summary>
        Public Property Positiva As Boolean
        Public Property TipoSucesso As ClassesNotasTipoSucesso

        Public Sub New()
        End Sub

        ''' <summary>A band of the scale: its name, value, whether it is positive, its grades and whether it counts as success.</summary>
        Public Sub New(nome As String, valor As Integer, positiva As Boolean, gama As List(Of String), tipoSucesso As ClassesNotasTipoSucesso)
            Me.Nome = nome
            Me.Descricao = nome
            Me.Valor = valor
            Me.Minimo = valor
            Me.Maximo = valor
            Me.Positiva = positiva
            Me.Gama = If(gama, New List(Of String))
            Me.TipoSucesso = tipoSucesso
        End Sub

        ''' <summary>Success or failure of a level of basic education (1 to 5): level 3 and above is success.</summary>
        Public Shared Function TipoSucessoFromNotaBasico(valor As Integer) As ClassesNotasTipoSucesso
            Return If(valor >= 3, ClassesNotasTipoSucesso.Sucesso, ClassesNotasTipoSucesso.Insucesso)
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOAlunoDaTurmaEDisciplina
        ''' <summary>The student's number in the class (same as NumeroAluno).</summary>
        Public Property Ordem As Integer
            Get
                Return NumeroAluno
            End Get
            Set(value As Integer)
                NumeroAluno = value
            End Set
        End Property
        ''' <summary>The student's process number (same as NumeroProcesso).</summary>
        Public Property Processo As Integer
            Get
                Return NumeroProcesso
            End Get
            Set(value As Integer)
                NumeroProcesso = value
            End Set
        End Property
    End Class

    Partial Public Class DTOTurmas
        ''' <summary>The characterisation questionnaire that applies to the class.</summary>
        Public Property IDQuestionarioCaracterizacao As String
        ''' <summary>A copy of the class record that can be changed without touching this one.</summary>
        Public Function DeepClone() As DTOTurmas
            Return DirectCast(MemberwiseClone(), DTOTurmas)
        End Function
    End Class

    Partial Public Class DTODisciplina
        ''' <summary>The key of the subject (same as PK_Disciplina).</summary>
        Public Property IDTabelaDisciplina As Integer
            Get
                Return PK_Disciplina
            End Get
            Set(value As Integer)
                PK_Disciplina = value
            End Set
        End Property
        ''' <summary>The kind (group) of the subject (same as FK_TipoDisciplina).</summary>
        Public Property ID_GrupoDisciplina As Integer
            Get
                Return FK_TipoDisciplina
            End Get
            Set(value As Integer)
                FK_TipoDisciplina = value
            End Set
        End Property
        Public Property FK_MatrizModuloVocacional As Integer
    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>The application that serves a teaching modality.</summary>
        Public Shared Function GetAppItemFromModalidade(modalidade As ModalidadeDeEnsino) As InovarMais.Core.Shared.AppItem
            Return EnsinoBasico.UtilService.GetAppItemFromModalidade(modalidade)
        End Function

    End Class

End Namespace
