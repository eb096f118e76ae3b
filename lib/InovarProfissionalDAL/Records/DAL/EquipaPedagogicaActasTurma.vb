' Record class of the table EquipaPedagogicaActasTurma (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class EquipaPedagogicaActasTurma
        Inherits ActiveRecord(Of EquipaPedagogicaActasTurma)

        ''' <summary>
        ''' Holds the table definition that Schema builds on its first read. Being Shared, one
        ''' definition serves every EquipaPedagogicaActasTurma instance, and the nested Columns
        ''' names must agree with it.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Starts a blank record and flags it with MarkNew, so the ActiveRecord base treats a later
        ''' save as the insert of a new row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Fills the record from the row whose primary key equals keyID. That key is
            ' Pk_EquipaPedagogicaActasTurma, the column Schema registers as key.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' columnName is matched by name against the schema. Passing one of the Columns
            ' constants keeps the lookup aligned with the AddColumn names.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The definition is built only while the shared field is still Nothing. Every
                ' later read returns the cached object without repeating the AddColumn calls.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("EquipaPedagogicaActasTurma", "Profissional")
                    ' Only the key column is registered with the two extra True arguments. Both
                    ' foreign-key columns below are plain Int32 entries.
                    t.AddColumn("Pk_EquipaPedagogicaActasTurma", DbType.Int32, True, True)
                    t.AddColumn("Fk_EquipaPedagogicaActas", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base reads table metadata through this override. Returning Schema gives
        ''' it the same shared object that the static ...Column properties use.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_EquipaPedagogicaActasTurma As Integer
            Get
                ' Integer is a value type, so this getter cannot return Nothing. None of the three
                ' columns of this record has a HasValue companion.
                Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActasTurma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EquipaPedagogicaActasTurma, value)
            End Set
        End Property

        ''' <summary>
        ''' Looks up the column definition by its literal name, so callers can build queries or bind
        ''' to the column without an instance.
        ''' </summary>
        Public Shared ReadOnly Property Pk_EquipaPedagogicaActasTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_EquipaPedagogicaActasTurma")
            End Get
        End Property

        Public Property Fk_EquipaPedagogicaActas As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_EquipaPedagogicaActas)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EquipaPedagogicaActas, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_EquipaPedagogicaActasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_EquipaPedagogicaActas")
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
        ''' Each constant must equal the name given to AddColumn in Schema, because every getter and
        ''' setter reaches its column only through these strings.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EquipaPedagogicaActasTurma As String = "Pk_EquipaPedagogicaActasTurma"
            Public Const Fk_EquipaPedagogicaActas As String = "Fk_EquipaPedagogicaActas"
            Public Const Fk_Turma As String = "Fk_Turma"
        End Class

    End Class

    <Serializable>
    Public Partial Class EquipaPedagogicaActasTurmaCollection
        Inherits ActiveList(Of EquipaPedagogicaActasTurma, EquipaPedagogicaActasTurmaCollection)
    End Class

End Namespace
