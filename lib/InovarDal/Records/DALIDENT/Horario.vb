' Record class of the table Horario (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class Horario
        Inherits ActiveRecord(Of Horario)

        ''' <summary>
        ''' Shared cache for the Horario table description. It is filled once on the first read of
        ''' Schema and reused by all instances and by the shared *Column properties.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record and marks it new with MarkNew, so the ActiveRecord base treats
        ''' it as not yet stored.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' keyID is matched through LoadByKey against Pk_Horario, the only column given the two
        ''' extra True flags in Schema.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads through LoadByParam on any named column. Using a constant from Columns keeps the
        ''' name identical to the one registered in Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Builds the twelve-column description of Horario with "Identificacao" as its second
        ''' argument. Each DbType must match the type its property reads, for example
        ''' DbType.DateTime for the Date property Dia.
        ''' </summary>
        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The table is assigned to _schema only after all AddColumn calls, so a
                ' non-Nothing _schema holds the complete list.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Horario", "Identificacao")
                    t.AddColumn("Pk_Horario", DbType.Int32, True, True)
                    t.AddColumn("AplicacaoOrigem", DbType.Int32)
                    ' Dia is the only date column here; the start and end times sit in their own
                    ' String columns, HoraInicio and HoraTermo.
                    t.AddColumn("Dia", DbType.DateTime)
                    t.AddColumn("Fk_ActividadeNaoLectiva", DbType.Int32)
                    t.AddColumn("Fk_Disciplina", DbType.Int32)
                    t.AddColumn("Fk_GrupoOpcaoDisciplinar", DbType.Int32)
                    t.AddColumn("Fk_Professor", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    ' HoraInicio and HoraTermo are String columns, so any ordering or comparison
                    ' of them is by text. "09:00" sorts before "10:00", but "9:00" sorts after
                    ' "10:00" because "9" is greater than "1".
                    t.AddColumn("HoraInicio", DbType.String)
                    t.AddColumn("HoraTermo", DbType.String)
                    ' ListaAlunos is a single String column; this class neither splits nor checks
                    ' its contents.
                    t.AddColumn("ListaAlunos", DbType.String)
                    t.AddColumn("NumeroTurno", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Override that hands the shared Schema to the ActiveRecord base, so its loads and saves
        ''' use the same column list as the typed properties below.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' The getter and setter delegate to GetColumnValue and SetColumnValue, keyed by the
        ''' Columns constant. The value is held by the base record, not by a field here.
        ''' </summary>
        Public Property Pk_Horario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Horario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Horario, value)
            End Set
        End Property

        ''' <summary>
        ''' Shared lookup by literal name. The first access of any such property triggers the Schema
        ''' build.
        ''' </summary>
        Public Shared ReadOnly Property Pk_HorarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Horario")
            End Get
        End Property

        ''' <summary>
        ''' No property in Horario has a HasValue companion, so AplicacaoOrigem and the other
        ''' Integer properties expose only the typed value.
        ''' </summary>
        Public Property AplicacaoOrigem As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.AplicacaoOrigem)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.AplicacaoOrigem, value)
            End Set
        End Property

        Public Shared ReadOnly Property AplicacaoOrigemColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AplicacaoOrigem")
            End Get
        End Property

        ''' <summary>
        ''' Dia is read with GetColumnValue(Of Date), Date being the VB name for DateTime, which
        ''' matches DbType.DateTime in Schema.
        ''' </summary>
        Public Property Dia As Date
            Get
                Return GetColumnValue(Of Date)(Columns.Dia)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.Dia, value)
            End Set
        End Property

        Public Shared ReadOnly Property DiaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Dia")
            End Get
        End Property

        ''' <summary>
        ''' Fk_ActividadeNaoLectiva, Fk_Disciplina, Fk_GrupoOpcaoDisciplinar, Fk_Professor and
        ''' Fk_Turma are five independent Int32 columns. This class loads none of the rows they
        ''' refer to and checks no combination of them.
        ''' </summary>
        Public Property Fk_ActividadeNaoLectiva As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ActividadeNaoLectiva)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ActividadeNaoLectiva, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ActividadeNaoLectivaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ActividadeNaoLectiva")
            End Get
        End Property

        Public Property Fk_Disciplina As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Disciplina)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Disciplina, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_DisciplinaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Disciplina")
            End Get
        End Property

        Public Property Fk_GrupoOpcaoDisciplinar As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_GrupoOpcaoDisciplinar)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_GrupoOpcaoDisciplinar")
            End Get
        End Property

        Public Property Fk_Professor As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Professor)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Professor, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ProfessorColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Professor")
            End Get
        End Property

        Public Property Fk_Turma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Turma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Turma, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Turma")
            End Get
        End Property

        ''' <summary>
        ''' The value is stored and returned as text with no parsing, so a caller that wants a time
        ''' value must convert it itself.
        ''' </summary>
        Public Property HoraInicio As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraInicio)
            End Get
            Set(value As String)
                SetColumnValue(Columns.HoraInicio, value)
            End Set
        End Property

        Public Shared ReadOnly Property HoraInicioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("HoraInicio")
            End Get
        End Property

        ''' <summary>
        ''' HoraTermo is written independently of HoraInicio; nothing in this class compares the
        ''' two.
        ''' </summary>
        Public Property HoraTermo As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraTermo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.HoraTermo, value)
            End Set
        End Property

        Public Shared ReadOnly Property HoraTermoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("HoraTermo")
            End Get
        End Property

        ''' <summary>
        ''' The getter returns the whole String as stored; any list structure inside it is handled
        ''' by callers, not by this class.
        ''' </summary>
        Public Property ListaAlunos As String
            Get
                Return GetColumnValue(Of String)(Columns.ListaAlunos)
            End Get
            Set(value As String)
                SetColumnValue(Columns.ListaAlunos, value)
            End Set
        End Property

        Public Shared ReadOnly Property ListaAlunosColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ListaAlunos")
            End Get
        End Property

        ''' <summary>
        ''' NumeroTurno is a plain Int32, and no range is enforced in this class.
        ''' </summary>
        Public Property NumeroTurno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroTurno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroTurno, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroTurnoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroTurno")
            End Get
        End Property

        ''' <summary>
        ''' Constants naming the twelve columns. Each must stay identical to its AddColumn name and
        ''' to the literal in the matching *Column property, since the three are written separately.
        ''' </summary>
        Public NotInheritable Class Columns
            ''' <summary>
            ''' As VB Const values these are compiled into callers, so renaming one requires the
            ''' callers to be rebuilt.
            ''' </summary>
            Public Const Pk_Horario As String = "Pk_Horario"
            Public Const AplicacaoOrigem As String = "AplicacaoOrigem"
            Public Const Dia As String = "Dia"
            Public Const Fk_ActividadeNaoLectiva As String = "Fk_ActividadeNaoLectiva"
            Public Const Fk_Disciplina As String = "Fk_Disciplina"
            Public Const Fk_GrupoOpcaoDisciplinar As String = "Fk_GrupoOpcaoDisciplinar"
            Public Const Fk_Professor As String = "Fk_Professor"
            Public Const Fk_Turma As String = "Fk_Turma"
            Public Const HoraInicio As String = "HoraInicio"
            Public Const HoraTermo As String = "HoraTermo"
            Public Const ListaAlunos As String = "ListaAlunos"
            Public Const NumeroTurno As String = "NumeroTurno"
        End Class

    End Class

End Namespace
