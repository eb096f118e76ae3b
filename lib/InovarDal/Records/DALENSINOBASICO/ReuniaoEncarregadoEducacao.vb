' Record class of the table ReuniaoEncarregadoEducacao (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class ReuniaoEncarregadoEducacao
        Inherits ActiveRecord(Of ReuniaoEncarregadoEducacao)

        ''' <summary>
        ''' Shared cache of the table description, Nothing until Schema is read for the first time.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills this instance from the row whose primary key equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row through one column and value, for example Columns.Fk_Turma and a class key;
        ''' the column name should come from Columns.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' First read only: creates the table with its key and two Int32 columns, stores
                ' it, and returns it; later reads return the stored object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("ReuniaoEncarregadoEducacao", "Regulares")
                    t.AddColumn("Pk_ReuniaoEncarregadoEducacao", DbType.Int32, True, True)
                    t.AddColumn("Aplicacao", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Gives the base class the same table that the static column properties read, so both
        ''' always agree on column names and types.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_ReuniaoEncarregadoEducacao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_ReuniaoEncarregadoEducacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ReuniaoEncarregadoEducacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ReuniaoEncarregadoEducacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_ReuniaoEncarregadoEducacao")
            End Get
        End Property

        ''' <summary>
        ''' Aplicacao is stored and returned as a plain Integer, converted by GetColumnValue(Of
        ''' Integer) on every read.
        ''' </summary>
        Public Property Aplicacao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Aplicacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Aplicacao, value)
            End Set
        End Property

        ''' <summary>
        ''' Returns the column description from the shared schema by literal name, not this record's
        ''' value.
        ''' </summary>
        Public Shared ReadOnly Property AplicacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Aplicacao")
            End Get
        End Property

        ''' <summary>
        ''' The class key this record belongs to, kept as an Integer like the other foreign-key
        ''' columns.
        ''' </summary>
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
        ''' Every constant here must equal the text used in Schema and in the static column
        ''' properties, or lookups by name will not find the column.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_ReuniaoEncarregadoEducacao As String = "Pk_ReuniaoEncarregadoEducacao"
            Public Const Aplicacao As String = "Aplicacao"
            Public Const Fk_Turma As String = "Fk_Turma"
        End Class

    End Class

    <Serializable>
    Public Partial Class ReuniaoEncarregadoEducacaoCollection
        Inherits ActiveList(Of ReuniaoEncarregadoEducacao, ReuniaoEncarregadoEducacaoCollection)
    End Class

End Namespace
