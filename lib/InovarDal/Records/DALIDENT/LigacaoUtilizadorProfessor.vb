' Record class of the table LigacaoUtilizadorProfessor (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class LigacaoUtilizadorProfessor
        Inherits ActiveRecord(Of LigacaoUtilizadorProfessor)

        ''' <summary>
        ''' Filled on the first read of Schema and then shared by every LigacaoUtilizadorProfessor
        ''' instance; nothing else assigns it.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record that MarkNew flags as new, so its first save inserts a row
        ''' instead of updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_LigacaoUtilizadorProfessor equals keyID, the one column that
        ''' Schema declares with the two True flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by any single column and value. For example, (Columns.Fk_Utilizador, 7) loads a
        ''' row whose Fk_Utilizador is 7. Pass a name from Columns so it matches the schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The table definition is built only on the first access. Its column names must
                ' stay identical to the Columns constants, because the accessors and GetColumn
                ' look columns up by these strings.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("LigacaoUtilizadorProfessor", "Identificacao")
                    t.AddColumn("Pk_LigacaoUtilizadorProfessor", DbType.Int32, True, True)
                    ' Fk_Professor and Fk_Utilizador are plain Int32 columns, passed without the
                    ' flags that mark the key column.
                    t.AddColumn("Fk_Professor", DbType.Int32)
                    t.AddColumn("Fk_Utilizador", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' ActiveRecord reads the table layout through this override, so it returns the same cached
        ''' Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_LigacaoUtilizadorProfessor As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_LigacaoUtilizadorProfessor)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_LigacaoUtilizadorProfessor, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_LigacaoUtilizadorProfessorColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_LigacaoUtilizadorProfessor")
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

        Public Property Fk_Utilizador As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Utilizador)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Utilizador, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_UtilizadorColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Utilizador")
            End Get
        End Property

        ''' <summary>
        ''' These names are used by the property accessors and by callers of the column constructor.
        ''' A rename has to change this class, the AddColumn call and the matching *Column property
        ''' together.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_LigacaoUtilizadorProfessor As String = "Pk_LigacaoUtilizadorProfessor"
            Public Const Fk_Professor As String = "Fk_Professor"
            Public Const Fk_Utilizador As String = "Fk_Utilizador"
        End Class

    End Class

End Namespace
