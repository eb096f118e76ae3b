' Holds the selections a user makes on screens (class, student, enrolment, discipline, module,
' teacher, month and year) and the tables, image byte arrays and lists that feed later reports, as
' mutable properties set by one caller and read by another. Many getters turn a missing value into
' an empty string, table or collection, and most of them store that new object so that later
' changes persist. Reporting_Filtros and Reporting_Lista_Alunos_S6 return a new empty object on
' every read without storing it. The Turmas, Matriculas and discipline-list helpers come in pairs:
' the plain Add accumulates entries, while the Start/New variant swaps in a new collection first
' so only one selection remains. TurmasAutoFill reads FK_Turma and Nome_Turma, so those must be
' set before it is called.
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs
Imports Relatorios.Alunos.EB171
''' <summary>
''' Every member is an instance member and none is Shared, so each instance keeps its own
''' independent set of selections and report data. Integer properties read 0 and object properties
''' read Nothing until they are assigned, except where a getter or initializer supplies a value.
''' </summary>
Public Class SessionHelperReport

#Region "Variáveis Helpers"

    ''' <summary>
    ''' This is the item type of the private discipline list. It is built only by AddDisciplina, and
    ''' RemoveDisciplina matches entries by DisciplinaId alone.
    ''' </summary>
    Public Class DadosDisciplina
        Public Property DisciplinaId As Integer
        Public Property OfertaTurnoId As Integer
        Public Property Disciplina As String
        Public Property Turno As Integer
    End Class
#Region "Assiduidade"
    ''' <summary>
    ''' Cód Turma da página inicial de Asiduidade
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Assinc_Fk_Turma As Integer

    ''' <summary>
    ''' Nome das Turmas da tela inicial de Assiduidade
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Assinc_Nome_Turma As String

    ''' <summary>
    ''' Permissões do utilizador para a App de Assiduidade
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Assinc_App As AppItem

#End Region
#Region "Relatório de registos"
    ''' <summary>
    ''' These records-report selections are plain auto-properties with no defaults or validation, so
    ''' an id that was never set reads as 0 and cannot be told apart from an id of 0.
    ''' </summary>
    Public Property Sybenia_Fk_Turma As Integer

    Public Property Sybenia_Fk_Modulo As Integer

    Public Property Sybenia_Fk_Disciplina As Integer

    Public Property Sybenia_Fk_Componente As Integer

    Public Property Sybenia_NomeDisciplina As String

    Public Property Sybenia_Modulo As String

#End Region
#Region "Ensino Recorrente"
    ''' <summary>
    ''' Pk Turma Do EFA
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EFA_FK_Turma As Integer
    ''' <summary>
    ''' This value is stored separately from EFA_FK_Turma and no setter links them, so a caller that
    ''' changes one must also update the other if both should refer to the same class.
    ''' </summary>
    Public Property EFA_FK_Turma_Sumarios As Integer
    Public Property EFA_IdTurmaModulo As Integer

    Public Property EFA_IdDisciplinaTurma As Integer

    ''' <summary>
    ''' DTO Disciplinas Para os Sumários
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EFA_DisciplinaTurma_Sumario As DTODisciplinasEFA

    ''' <summary>
    ''' Mês Escolhido para impressão das pre impressões
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EFA_Mes_Escolhido_Para_Impressao As Integer
    ''' <summary>
    ''' Ano Escolhido para impressão das pre impressões
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EFA_Ano_Escolhido_Para_Impressao As Integer
    ''' <summary>
    ''' Pk Matricula do Aluno selecionado nas pre impressões
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EFA_Pk_Matricula As Integer
    ''' <summary>
    ''' Pk EquipaPedagogicaActa Para aceder ao Relatório
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EFA_PK_EquipaPedagogicaActa As Integer
    ''' <summary>
    ''' These evaluation selections are independent of the other EFA_ ids above, and setting one of
    ''' them changes nothing else in the class.
    ''' </summary>
    Public Property EFA_FK_Turma_Avaliacao As Integer
    Public Property EFA_FK_Modulo_Avaliacao As Integer
    Public Property EFA_FK_Disciplina_Avaliacao As Integer

    ''' <summary>
    ''' The string stays Nothing until assigned, because this property has no fallback to "" like
    ''' Nome_Professor has.
    ''' </summary>
    Public Property EFA_Tipo_Modulo_Avaliacao As String
#End Region

#Region "Menu Gestão"
    ''' <summary>
    ''' Menu Gestão
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _AImprimirPeloMenuGestao As Boolean
    ''' <summary>
    ''' The getter always yields the stored flag, which is False until a caller sets it.
    ''' </summary>
    Public Property AImprimirPeloMenuGestao As Boolean
        Get
            If _AImprimirPeloMenuGestao = False Then
                Return False
            Else
                Return _AImprimirPeloMenuGestao
            End If
        End Get
        Set(value As Boolean)
            _AImprimirPeloMenuGestao = value
        End Set
    End Property

    ''' <summary>
    ''' Pk de uma turma
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_Turma() As Integer

    ''' <summary>
    ''' Estrutura classica de turma.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AppItemTurma As AppItem

    ''' <summary>
    ''' PK grupo de  opção disciplinar selecionado
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_GrupoOpcaoDisciplinar As Integer

    ''' <summary>
    ''' Nome TUrma escolhida no menu de gestão
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Nome_Turma As String

    ''' <summary>
    ''' The student id is not kept in step with FK_Matricula. The Matriculas dictionary further down
    ''' holds the enrolment-to-student pairs on its own.
    ''' </summary>
    Public Property FK_Aluno As Integer
    ''' <summary>
    ''' Pk Matricula do aluno Selecionado.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_Matricula As Integer

    ''' <summary>
    ''' Pk da disciplina Selecionada
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_Disciplina As Integer

    ''' <summary>
    ''' Tipo de Disciplina
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IdTipoDisciplina As Integer
    ''' <summary>
    ''' Pk ofertaturno 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_OfertaTurno As Integer

    ''' <summary>
    ''' Pk ofertacurricular
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_OfertaCurricular As Integer

    ''' <summary>
    ''' Pk Dtomatriz Curricular
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_MatrizCurricular As Integer
    ''' <summary>
    ''' This is a separate value from FK_MatrizCurricular. Neither setter writes the other.
    ''' </summary>
    Public Property FK_MatrizCurricular_MenuEA As Integer

    Public Property IDCursoSelecionadoHabilitacoesDoVocacional As Integer
    ''' <summary>
    ''' Pk nivelensino
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_NivelEnsino As Integer

    Public Property FK_Modulo As Integer

    Public Property FK_ExameTransicao As Integer
    Public Property Grau As Integer

    ''' <summary>
    ''' Like every Boolean here without an initializer, this starts False.
    ''' </summary>
    Public Property SoSec As Boolean
    ''' <summary>
    ''' Ano Escolar selecionado para o relátio EB208
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDAno_EB208 As Integer

    ''' <summary>
    ''' Disciplina selecionado para o relátio EB208
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDDisciplina_EB208 As Integer

    ''' <summary>
    ''' Tipo de disciplina selecionado para o relátio EB208
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDTipoDisciplina_EB208 As Integer
    ''' <summary>
    ''' Oferta do curso selecionado para o relátio EB208
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDOfertaCurso_EB208 As Integer

    ''' <summary>
    ''' Grupo de Opcao Disciplinar selecionado para o relátio EB208
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDGrupoOpcaoDisciplinar_EB208 As Integer

    ''' <summary>
    ''' Turma selcionada para o relátio EB208
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDTurma_EB208 As Integer

    ''' <summary>
    ''' Modulo selcionado para o relátio EB208
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDModulo_EB208 As Integer

    Private _Reporting_Nome_Disciplina As String
    ''' <summary>
    ''' The getter turns Nothing into "" and writes that back into the field, so callers can compare
    ''' or concatenate without a null check. Assigning Nothing is accepted and reads back as "".
    ''' </summary>
    Public Property Reporting_Nome_Disciplina As String
        Get
            If _Reporting_Nome_Disciplina Is Nothing Then
                _Reporting_Nome_Disciplina = ""
            End If
            Return _Reporting_Nome_Disciplina
        End Get
        Set(ByVal value As String)
            _Reporting_Nome_Disciplina = value
        End Set
    End Property

    ''' <summary>
    ''' Aula conjunta
    ''' </summary>
    Public Property Reporting_Aula_Conjunta As Boolean

    ''' <summary>
    ''' pk professor Selecionado
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FK_Professor As Integer

    Private _Nome_Professor As String
    ''' <summary>
    ''' Nome professor Selecionado
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Nome_Professor As String
        Get
            ' This uses the same normalization as Reporting_Nome_Disciplina: an unset or Nothing
            ' name is stored and returned as "".
            If _Nome_Professor Is Nothing Then
                _Nome_Professor = ""
            End If
            Return _Nome_Professor
        End Get
        Set(value As String)
            _Nome_Professor = value
        End Set
    End Property

    Public Property FK_Empresa As Integer

    Public Property FK_EmpresaProtocolo As Integer

    Public Property FK_MatriculaAlunoECT As Integer

    Public Property EB028ComFaltasRecuperadas As Boolean

    ''' <summary>
    ''' Both values are plain integers that read 0 until a report screen assigns them.
    ''' </summary>
    Public Property Reporting_Analise_PeriodoActivo As Integer
    Public Property Reporting_Analise_AnoLectivo As Integer

    ''' <summary>
    ''' The initializer creates the dictionary once per instance, so entries can be added without
    ''' any prior assignment. There is no getter fallback, though, so assigning Nothing makes later
    ''' reads return Nothing.
    ''' </summary>
    Public Property Reporting_DicionarioDeGraficos As New Dictionary(Of String, Byte())

    Private _Reporting_Filtros As DataTable
    ''' <summary>
    ''' When no table has been assigned, each read returns a brand-new empty DataTable that is not
    ''' stored. For example, calling Reporting_Filtros.Columns.Add(...) on an unset property and
    ''' then reading the property again gives a table with zero columns. Callers must build a table
    ''' and pass it to the setter.
    ''' </summary>
    Public Property Reporting_Filtros As DataTable
        Get
            If _Reporting_Filtros Is Nothing Then
                Return New DataTable
            Else
                Return _Reporting_Filtros
            End If

        End Get
        Set(value As DataTable)
            _Reporting_Filtros = value
        End Set
    End Property

    Private _Reporting_Nome_Grupo_Apoio As String
    ''' <summary>
    ''' QTR2
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Reporting_Nome_Grupo_Apoio As String
        Get
            ' The empty string is returned but not stored, so the field stays Nothing until set.
            ' Because strings are immutable, callers see no difference from the storing pattern
            ' used by the other name properties.
            If _Reporting_Nome_Grupo_Apoio Is Nothing Then
                Return ""
            Else
                Return _Reporting_Nome_Grupo_Apoio
            End If
        End Get
        Set(ByVal value As String)
            _Reporting_Nome_Grupo_Apoio = value
        End Set
    End Property

    ''' <summary>
    ''' Each of these four dictionaries is created with the instance and is distinct from
    ''' Reporting_DicionarioDeGraficos and from the others. Writing to one, or replacing it through
    ''' its setter, leaves the rest untouched.
    ''' </summary>
    Public Property Reporting_Lista_Imagens_Reports_Aproveitamento As New Dictionary(Of String, Byte()) 'Lista imagens Aproveitamento
    Public Property Reporting_Lista_Imagens_Reports_Disciplina_Turma As New Dictionary(Of String, Byte()) 'Lista imagens Disciplinas por Turma
    Public Property Reporting_Lista_Imagens_Reports_Turmas_Ano As New Dictionary(Of String, Byte()) 'Lista imagens Turmas Ano

    Public Property Reporting_Lista_Imagens_Reports_Turmas_Disciplina As New Dictionary(Of String, Byte()) 'Lista imagens Turmas Por Disciplina

    Private _Reporting_Nome_Escola_Seleciona_Graficos As String
    ''' <summary>
    ''' Nothing is stored back as "", the same as the other name properties.
    ''' </summary>
    Public Property Reporting_Nome_Escola_Seleciona_Graficos As String
        Get
            If _Reporting_Nome_Escola_Seleciona_Graficos Is Nothing Then
                _Reporting_Nome_Escola_Seleciona_Graficos = ""
            End If
            Return _Reporting_Nome_Escola_Seleciona_Graficos
        End Get
        Set(value As String)
            _Reporting_Nome_Escola_Seleciona_Graficos = value
        End Set
    End Property

    Private _Reporting_DataTable_Estatistica_Disciplinas As DataTable
    ''' <summary>
    ''' On the first read an empty DataTable is created and stored, so rows or columns added to the
    ''' returned table persist, unlike with Reporting_Filtros. The docente, alunos, turma-disciplina
    ''' and alunos-sec tables below follow the same rule.
    ''' </summary>
    Public Property Reporting_DataTable_Estatistica_Disciplinas As DataTable
        Get
            If _Reporting_DataTable_Estatistica_Disciplinas Is Nothing Then
                _Reporting_DataTable_Estatistica_Disciplinas = New DataTable
            End If
            Return _Reporting_DataTable_Estatistica_Disciplinas
        End Get
        Set(ByVal value As DataTable)
            _Reporting_DataTable_Estatistica_Disciplinas = value
        End Set
    End Property

    Private _Reporting_DataTable_Estatistica_Docente As DataTable
    Public Property Reporting_DataTable_Estatistica_Docente As DataTable
        Get
            If _Reporting_DataTable_Estatistica_Docente Is Nothing Then
                _Reporting_DataTable_Estatistica_Docente = New DataTable
            End If
            Return _Reporting_DataTable_Estatistica_Docente
        End Get
        Set(ByVal value As DataTable)
            _Reporting_DataTable_Estatistica_Docente = value
        End Set
    End Property

    Private _Reporting_DataTable_Estatistica_Alunos As DataTable
    Public Property Reporting_DataTable_Estatistica_Alunos As DataTable
        Get
            If _Reporting_DataTable_Estatistica_Alunos Is Nothing Then
                _Reporting_DataTable_Estatistica_Alunos = New DataTable
            End If
            Return _Reporting_DataTable_Estatistica_Alunos
        End Get
        Set(ByVal value As DataTable)
            _Reporting_DataTable_Estatistica_Alunos = value
        End Set
    End Property

    Private _Reporting_DataTable_Estatistica_TurmaDisciplina As DataTable
    Public Property Reporting_DataTable_Estatistica_TurmaDisciplina As DataTable
        Get
            If _Reporting_DataTable_Estatistica_TurmaDisciplina Is Nothing Then
                _Reporting_DataTable_Estatistica_TurmaDisciplina = New DataTable
            End If
            Return _Reporting_DataTable_Estatistica_TurmaDisciplina
        End Get
        Set(ByVal value As DataTable)
            _Reporting_DataTable_Estatistica_TurmaDisciplina = value
        End Set
    End Property

    Private _Reporting_DataTable_Estatistica_AlunosSec As DataTable
    ''' <summary>
    ''' This table is kept separate from Reporting_DataTable_Estatistica_Alunos, and filling one
    ''' leaves the other empty.
    ''' </summary>
    Public Property Reporting_DataTable_Estatistica_AlunosSec As DataTable
        Get
            If _Reporting_DataTable_Estatistica_AlunosSec Is Nothing Then
                _Reporting_DataTable_Estatistica_AlunosSec = New DataTable
            End If
            Return _Reporting_DataTable_Estatistica_AlunosSec
        End Get
        Set(ByVal value As DataTable)
            _Reporting_DataTable_Estatistica_AlunosSec = value
        End Set
    End Property

    ''' <summary>
    ''' These three tables are created eagerly at construction instead of lazily. Since there is no
    ''' getter fallback, assigning Nothing makes later reads return Nothing.
    ''' </summary>
    Public Property Reporting_DataTable_Estatistica_Excelencia As DataTable = New DataTable

    Public Property Reporting_DataTable_Estatistica_AlunoEX As DataTable = New DataTable

    Public Property Reporting_DataTable_Estatistica_GlobalEX As DataTable = New DataTable

    ''' <summary>
    ''' This reads DateTime.MinValue until it is assigned.
    ''' </summary>
    Public Property DataHorario As DateTime

    Private _Turmas As Dictionary(Of Integer, String)
    ''' <summary>
    ''' This maps class ids to class names. It is created and stored on first read, so the helper
    ''' methods below can always index into it.
    ''' </summary>
    Public Property Turmas As Dictionary(Of Integer, String)
        Get
            If _Turmas Is Nothing Then
                _Turmas = New Dictionary(Of Integer, String)
            End If
            Return _Turmas
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            _Turmas = value
        End Set
    End Property

    ''' <summary>
    ''' Ids below 1 are ignored, which covers the 0 an unset Integer id holds. The indexer inserts a
    ''' new entry or overwrites an existing one. For example, TurmasAdd(5, "A") then TurmasAdd(5,
    ''' "B") leaves the single entry 5 → "B", while TurmasAdd(0, "X") changes nothing.
    ''' </summary>
    Public Sub TurmasAdd(pk As Integer, value As String)
        If pk >= 1 Then
            Dim _TempDictionary As Dictionary(Of Integer, String) = Me.Turmas

            _TempDictionary(pk) = value

            ' This stores back the same dictionary instance that was just read through the getter.
            Me.Turmas = _TempDictionary

        End If

    End Sub
    ''' <summary>
    ''' Unlike TurmasAdd there is no id check here. Removing a key that is not present leaves the
    ''' dictionary unchanged and does not throw.
    ''' </summary>
    Public Sub TurmasRemove(pk As Integer)
        Dim _TempDictionary As Dictionary(Of Integer, String) = Me.Turmas
        _TempDictionary.Remove(pk)
        Me.Turmas = _TempDictionary
    End Sub
    ''' <summary>
    ''' The dictionary is replaced before adding, so Turmas ends with at most one entry. If pk is
    ''' below 1, TurmasAdd skips it and Turmas ends up empty.
    ''' </summary>
    Public Sub TurmasStartAdd(pk As Integer, value As String)
        Turmas = New Dictionary(Of Integer, String)
        TurmasAdd(pk, value)
    End Sub

    ''' <summary>
    ''' Clear empties the old dictionary before it is replaced, so a reference to it that a caller
    ''' still holds is emptied too. FK_Turma and Nome_Turma must already be set. If FK_Turma is
    ''' still 0, Turmas ends up empty.
    ''' </summary>
    Public Sub TurmasAutoFill()
        Turmas.Clear()
        TurmasStartAdd(FK_Turma, Nome_Turma)
    End Sub

    ''' <summary>
    ''' The dictionary is created eagerly, and the getter re-creates it if a caller has assigned
    ''' Nothing.
    ''' </summary>
    Private _Matriculas As New Dictionary(Of Integer, Integer)
    Public Property Matriculas As Dictionary(Of Integer, Integer)
        Get
            If _Matriculas Is Nothing Then
                _Matriculas = New Dictionary(Of Integer, Integer)
            End If

            Return _Matriculas
        End Get
        Set(ByVal value As Dictionary(Of Integer, Integer))
            _Matriculas = value
        End Set
    End Property

    ''' <summary>
    ''' The enrolment id is the key and the student id is the value, so adding the same enrolment
    ''' twice keeps only the last student id. There is no check on the ids here, so MatriculasAdd(0,
    ''' 0) does store key 0.
    ''' </summary>
    Public Sub MatriculasAdd(pkMatricula As Integer, pkAluno As Integer)

        Matriculas(pkMatricula) = pkAluno

    End Sub
    ''' <summary>
    ''' This swaps in a new dictionary without clearing the old one, so a reference to the previous
    ''' dictionary that a caller still holds keeps its entries. That differs from TurmasAutoFill.
    ''' </summary>
    Public Sub MatriculaStartAdd(pkMatricula As Integer, pkAluno As Integer)

        Matriculas = New Dictionary(Of Integer, Integer)

        MatriculasAdd(pkMatricula, pkAluno)

    End Sub

    Public Property PK_EquipaPedagogicaActa As Integer

    Public Property From_Comunicacoes_Email As Boolean

    ''' <summary>
    ''' The list is reachable only through the methods below. It allows duplicates and keeps the
    ''' order in which entries were added.
    ''' </summary>
    Private _Disciplinas As New List(Of DadosDisciplina)

    Public Sub AddDisciplina(disciplinaId As Integer, ofertaTurnoId As Integer, disciplina As String, turno As Integer)
        ' Entries are appended without a duplicate check, so adding the same DisciplinaId twice
        ' gives two entries. RemoveDisciplina later removes both.
        _Disciplinas.Add(New DadosDisciplina() With {.DisciplinaId = disciplinaId, .OfertaTurnoId = ofertaTurnoId, .Disciplina = disciplina, .Turno = turno})
    End Sub

    ''' <summary>
    ''' The list is reset and then given one entry, so afterwards it holds only this discipline.
    ''' </summary>
    Public Sub NewAddDisciplina(disciplinaId As Integer, ofertaTurnoId As Integer, disciplina As String, turno As Integer)
        ResetDisciplinas()
        AddDisciplina(disciplinaId, ofertaTurnoId, disciplina, turno)
    End Sub
    Public Sub ResetDisciplinas()
        ' This allocates a new list instead of clearing the current one, so a list a caller
        ' obtained earlier from GetDisciplinas keeps its old items.
        _Disciplinas = New List(Of DadosDisciplina)
    End Sub

    ''' <summary>
    ''' This returns the stored list itself, not a copy. Changes the caller makes show up in later
    ''' reads until ResetDisciplinas or NewAddDisciplina swaps the list.
    ''' </summary>
    Public Function GetDisciplinas() As List(Of DadosDisciplina)
        Return _Disciplinas
    End Function

    Public Sub RemoveDisciplina(disciplinaId As Integer)
        ' Every entry with a matching DisciplinaId is removed, whatever its OfertaTurnoId or
        ' Turno. For example, the entries (7, turno 1), (7, turno 2) and (9, turno 1) become just
        ' (9, turno 1) after RemoveDisciplina(7). If nothing matches, the list is left as it was.
        _Disciplinas.RemoveAll(Function(x) x.DisciplinaId = disciplinaId)
    End Sub

#End Region

#Region "Modulo Apoios e Impressões"

    ''' <summary>
    ''' The list is created per instance, while the selected entry below stays Nothing until
    ''' assigned.
    ''' </summary>
    Public Property ListaRelatoriosApoio As New List(Of DtoApoiosImpressoes)

    Public Property AlunosSeleccionadoRelatoriosApoio As DtoApoiosImpressoes

#End Region

#Region "Relatórios Comunicações"

    ''' <summary>
    ''' This id is stored apart from Reporting_PK_ReuniaoEncarregadoDeEducacao further down, and the
    ''' two are never synchronized.
    ''' </summary>
    Public Property PK_ReuniaoEncarregadoEducacao As Integer

    ''' <summary>
    ''' The QTU1 to QTU4 and CQAP1 tables are plain auto-properties that read Nothing until
    ''' assigned. CQAP2 to CQAP4, QTR5, QH1 and QH2 below instead create and store an empty table on
    ''' first read.
    ''' </summary>
    Public Property Reporting_DataTable_Mapa_QTU1 As DataTable

    Public Property Reporting_DataTable_Mapa_QTU2 As DataTable

    Public Property Reporting_DataTable_Mapa_QTU3 As DataTable

    Public Property Reporting_DataTable_Mapa_QTU4 As DataTable

    Public Property Reporting_DataTable_Mapa_CQAP1 As DataTable

    Private _Reporting_DataTableNegativasDisciplinaAno As DataTable
    ''' <summary>
    ''' This table is created and stored on first read, so rows added to the returned table are
    ''' kept.
    ''' </summary>
    Public Property Reporting_DataTableNegativasDisciplinaAno As DataTable
        Get
            If _Reporting_DataTableNegativasDisciplinaAno Is Nothing Then
                _Reporting_DataTableNegativasDisciplinaAno = New DataTable
            End If
            Return _Reporting_DataTableNegativasDisciplinaAno
        End Get
        Set(value As DataTable)
            _Reporting_DataTableNegativasDisciplinaAno = value
        End Set
    End Property

    Private _Reporting_DataTable_Mapa_CQAP2 As DataTable
    Public Property Reporting_DataTable_Mapa_CQAP2 As DataTable
        Get
            If _Reporting_DataTable_Mapa_CQAP2 Is Nothing Then
                _Reporting_DataTable_Mapa_CQAP2 = New DataTable
            End If
            Return _Reporting_DataTable_Mapa_CQAP2
        End Get
        Set(value As DataTable)
            _Reporting_DataTable_Mapa_CQAP2 = value
        End Set
    End Property

    Private _Reporting_DataTable_Mapa_CQAP3 As DataTable
    Public Property Reporting_DataTable_Mapa_CQAP3 As DataTable
        Get
            If _Reporting_DataTable_Mapa_CQAP3 Is Nothing Then
                _Reporting_DataTable_Mapa_CQAP3 = New DataTable
            End If
            Return _Reporting_DataTable_Mapa_CQAP3
        End Get
        Set(value As DataTable)
            _Reporting_DataTable_Mapa_CQAP3 = value
        End Set
    End Property

    Private _Reporting_DataTable_Mapa_CQAP4 As DataTable
    Public Property Reporting_DataTable_Mapa_CQAP4 As DataTable
        Get
            If _Reporting_DataTable_Mapa_CQAP4 Is Nothing Then
                _Reporting_DataTable_Mapa_CQAP4 = New DataTable
            End If
            Return _Reporting_DataTable_Mapa_CQAP4
        End Get
        Set(value As DataTable)
            _Reporting_DataTable_Mapa_CQAP4 = value
        End Set
    End Property

    Private _Reporting_DataTable_Mapa_QTR5 As DataTable
    Public Property Reporting_DataTable_Mapa_QTR5 As DataTable
        Get
            If _Reporting_DataTable_Mapa_QTR5 Is Nothing Then
                _Reporting_DataTable_Mapa_QTR5 = New DataTable
            End If
            Return _Reporting_DataTable_Mapa_QTR5
        End Get
        Set(value As DataTable)
            _Reporting_DataTable_Mapa_QTR5 = value
        End Set
    End Property

    Private _Reporting_DataTable_Mapa_QH1 As DataTable
    Public Property Reporting_DataTable_Mapa_QH1 As DataTable
        Get
            If _Reporting_DataTable_Mapa_QH1 Is Nothing Then
                _Reporting_DataTable_Mapa_QH1 = New DataTable
            End If
            Return _Reporting_DataTable_Mapa_QH1
        End Get
        Set(value As DataTable)
            _Reporting_DataTable_Mapa_QH1 = value
        End Set
    End Property

    Private _Reporting_DataTable_Mapa_QH2 As DataTable
    Public Property Reporting_DataTable_Mapa_QH2 As DataTable
        Get
            If _Reporting_DataTable_Mapa_QH2 Is Nothing Then
                _Reporting_DataTable_Mapa_QH2 = New DataTable
            End If
            Return _Reporting_DataTable_Mapa_QH2
        End Get
        Set(value As DataTable)
            _Reporting_DataTable_Mapa_QH2 = value
        End Set
    End Property


    Private _Reporting_Lista_Alunos_S6 As Dictionary(Of DTOAlunosTurma, List(Of DTODisciplinaImpressaoS6))
    ''' <summary>
    ''' Like Reporting_Filtros, this returns a new dictionary on every read while unset and does not
    ''' store it. Entries added that way are lost, so callers must assign a filled dictionary.
    ''' </summary>
    Public Property Reporting_Lista_Alunos_S6 As Dictionary(Of DTOAlunosTurma, List(Of DTODisciplinaImpressaoS6))
        Get
            If _Reporting_Lista_Alunos_S6 Is Nothing Then
                Return New Dictionary(Of DTOAlunosTurma, List(Of DTODisciplinaImpressaoS6))
            Else
                Return _Reporting_Lista_Alunos_S6
            End If
        End Get
        Set(value As Dictionary(Of DTOAlunosTurma, List(Of DTODisciplinaImpressaoS6)))
            _Reporting_Lista_Alunos_S6 = value
        End Set
    End Property

    Private _Professores As Dictionary(Of Integer, String)
    ''' <summary>
    ''' This is created and stored on first read. There are no add or remove helpers like the ones
    ''' for Turmas, so callers change the dictionary directly.
    ''' </summary>
    Public Property Professores As Dictionary(Of Integer, String)
        Get
            If _Professores Is Nothing Then
                _Professores = New Dictionary(Of Integer, String)
            End If
            Return _Professores
        End Get
        Set(value As Dictionary(Of Integer, String))
            _Professores = value
        End Set
    End Property


    Private _Reporting_AnoAgenda As Integer
    Public Property Reporting_AnoAgenda As Integer
        Get
            ' For an Integer, "= Nothing" compares with 0, so this branch only sets 0 when the
            ' field already holds 0. The getter therefore returns the stored value, which is 0
            ' until set.
            If _Reporting_AnoAgenda = Nothing Then
                _Reporting_AnoAgenda = 0
            End If
            Return _Reporting_AnoAgenda
        End Get
        Set(value As Integer)
            _Reporting_AnoAgenda = value
        End Set
    End Property

    Private _Reporting_MesAgenda As Integer
    Public Property Reporting_MesAgenda As Integer
        Get
            ' As with Reporting_AnoAgenda, the getter returns the stored month, which is 0 until a
            ' caller assigns it.
            If _Reporting_MesAgenda = Nothing Then
                _Reporting_MesAgenda = 0
            End If
            Return _Reporting_MesAgenda
        End Get
        Set(value As Integer)
            _Reporting_MesAgenda = value
        End Set
    End Property
    ''' <summary>
    ''' The pair is a structure, so until it is assigned its Key is DateTime.MinValue and its Value
    ''' list is Nothing.
    ''' </summary>
    Public Property Reporting_DataTable_AlunosReunioesEE As KeyValuePair(Of DateTime, List(Of String))

    Private _Reporting_DataTable_ReuniaoBlocosTurma As DataTable
    ''' <summary>
    ''' This table is created and stored on first read.
    ''' </summary>
    Public Property Reporting_DataTable_ReuniaoBlocosTurma As DataTable
        Get
            If _Reporting_DataTable_ReuniaoBlocosTurma Is Nothing Then
                _Reporting_DataTable_ReuniaoBlocosTurma = New DataTable
            End If
            Return _Reporting_DataTable_ReuniaoBlocosTurma
        End Get
        Set(value As DataTable)
            _Reporting_DataTable_ReuniaoBlocosTurma = value
        End Set
    End Property

    Private _Reporting_PK_ReuniaoEncarregadoDeEducacao As Integer
    Public Property Reporting_PK_ReuniaoEncarregadoDeEducacao As Integer
        Get
            ' The getter returns the stored id, which is 0 until set, the same as the other
            ' Integer properties with this check.
            If _Reporting_PK_ReuniaoEncarregadoDeEducacao = Nothing Then
                _Reporting_PK_ReuniaoEncarregadoDeEducacao = 0
            End If
            Return _Reporting_PK_ReuniaoEncarregadoDeEducacao
        End Get
        Set(value As Integer)
            _Reporting_PK_ReuniaoEncarregadoDeEducacao = value
        End Set
    End Property


    Private _IDAnoEscolarRelatorioTurmas As Integer
    Public Property IDAnoEscolarRelatorioTurmas As Integer
        Get
            ' The "= Nothing" test matches only 0, so this value reads 0 until assigned.
            If _IDAnoEscolarRelatorioTurmas = Nothing Then
                _IDAnoEscolarRelatorioTurmas = 0
            End If
            Return _IDAnoEscolarRelatorioTurmas
        End Get
        Set(value As Integer)
            _IDAnoEscolarRelatorioTurmas = value
        End Set
    End Property

    Private _ListaTurmasRelatorioFinalDePeriodoTurma As List(Of DTOTurmas)
    ''' <summary>
    ''' The list is created and stored on first read, so items a caller adds to it persist.
    ''' </summary>
    Public Property ListaTurmasRelatorioFinalDePeriodoTurma As List(Of DTOTurmas)
        Get
            If _ListaTurmasRelatorioFinalDePeriodoTurma Is Nothing Then
                _ListaTurmasRelatorioFinalDePeriodoTurma = New List(Of DTOTurmas)
            End If
            Return _ListaTurmasRelatorioFinalDePeriodoTurma
        End Get
        Set(value As List(Of DTOTurmas))
            _ListaTurmasRelatorioFinalDePeriodoTurma = value
        End Set
    End Property

    Private _ListaEscolasEscolhidas As List(Of DTOEscolasAgrup)
    ''' <summary>
    ''' This follows the same lazy pattern: reading before assignment stores and returns an empty
    ''' list.
    ''' </summary>
    Public Property ListaEscolasEscolhidas As List(Of DTOEscolasAgrup)
        Get
            If _ListaEscolasEscolhidas Is Nothing Then
                _ListaEscolasEscolhidas = New List(Of DTOEscolasAgrup)
            End If
            Return _ListaEscolasEscolhidas
        End Get
        Set(value As List(Of DTOEscolasAgrup))
            _ListaEscolasEscolhidas = value
        End Set
    End Property

    ''' <summary>
    ''' Both lists are created per instance and have no getter fallback, so assigning Nothing makes
    ''' later reads return Nothing.
    ''' </summary>
    Public Property AnosManuaisEscolares As New List(Of KeyValuePair(Of Integer, String))

    Public Property DisciplinasManuaisEscolares As New List(Of String)

    Private _Reporting_Obs_Comunicacao_De_Faltas As String
    ''' <summary>
    ''' An unset or Nothing observation is stored and returned as "".
    ''' </summary>
    Public Property Reporting_Obs_Comunicacao_De_Faltas As String
        Get
            If _Reporting_Obs_Comunicacao_De_Faltas Is Nothing Then
                _Reporting_Obs_Comunicacao_De_Faltas = ""
            End If
            Return _Reporting_Obs_Comunicacao_De_Faltas
        End Get
        Set(value As String)
            _Reporting_Obs_Comunicacao_De_Faltas = value
        End Set
    End Property


    ''' <summary>
    ''' This reads DateTime.MinValue until assigned, the same as the end date below.
    ''' </summary>
    Public Property Reporting_Data_Inicio_Comunicacao_De_Faltas As DateTime


    ''' <summary>
    ''' This flag starts True, unlike the other Boolean flags here, which start False.
    ''' </summary>
    Public Property Reporting_PDF_Comunicacao_De_Faltas As Boolean = True
    ''' <summary>
    ''' No code here checks that this end date falls on or after
    ''' Reporting_Data_Inicio_Comunicacao_De_Faltas.
    ''' </summary>
    Public Property Reporting_Data_Termo_Comunicacao_De_Faltas As DateTime

    ''' <summary>
    ''' The array is Nothing until a caller assigns it.
    ''' </summary>
    Public Property Reporting_Tipos_Faltas_Comunicacao_De_Faltas As PreImpressao_TiposFaltas.Faltas()


#End Region

#Region "Exames Externos"


    ''' <summary>
    ''' Lista com os Exames do 3ºciclo Ensino Secundario
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property lExamesExternosSecundario As List(Of DTODisciplinaParaExame)

    ''' <summary>
    '''  Exames Externos por ano clicado no quadro branco
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property exameExternoSecundario As DTODisciplinaParaExame


#End Region

#Region "Modulo Horários"

    ''' <summary>
    ''' Lista de ofertas curriculares de um professor.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDsOfertaTurnoProfessor As List(Of Integer)

#End Region

#End Region

#Region "Planificação do EB171"

    Private _Blocos As List(Of Tuple(Of Formula, List(Of TurmaEscola)))
    ''' <summary>
    ''' Each tuple pairs a Formula with its list of TurmaEscola. The outer list is created and
    ''' stored on first read, so blocks added to it persist.
    ''' </summary>
    Public Property Blocos As List(Of Tuple(Of Formula, List(Of TurmaEscola)))
        Get
            If _Blocos Is Nothing Then
                _Blocos = New List(Of Tuple(Of Formula, List(Of TurmaEscola)))
            End If
            Return _Blocos
        End Get
        Set(value As List(Of Tuple(Of Formula, List(Of TurmaEscola))))
            _Blocos = value
        End Set
    End Property

#End Region

#Region "Monitorização proposta"
    ''' <summary>
    ''' These export tables are plain auto-properties that read Nothing until assigned.
    ''' </summary>
    Public Property PropostasToExcel As DataTable

    Public Property MonitorizacaoCriteriosAlunosToExcel As DataTable

    Public Property MonitorizacaoCriteriosDisciplinasToExcel As DataTable
    Public Property MonitorizacaoCriteriosDocentesToExcel As DataTable
#End Region

#Region "Relatório Crer"
    ''' <summary>
    ''' These read 0 and Nothing until the report screen sets them.
    ''' </summary>
    Public Property Curso_Id As Integer
    Public Property NomeAluno As String
#End Region

#Region "Manuais do Profissional"

    ''' <summary>
    ''' The explicit False matches the default, so this flag has to be set to True before anything
    ''' that reads it sees True.
    ''' </summary>
    Public Property Reporting_PDF_ManuaisProfissional As Boolean = False

#End Region

End Class
