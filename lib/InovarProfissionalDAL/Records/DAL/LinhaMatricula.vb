' Record class of the table LinhaMatricula (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class LinhaMatricula
        Inherits ActiveRecord(Of LinhaMatricula)

        ''' <summary>
        ''' Shared cache of the table description. It starts as Nothing and is filled by the Schema
        ''' getter on first read, so every instance and every *Column property shares one object.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record marked as new, so a later save through the ActiveRecord base
        ''' inserts a row rather than updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_LinhaMatricula equals keyID; that is the column Schema declares
        ''' with the extra key flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by matching columnName against columnValue; columnName should be one of the
        ''' Columns constants so it names a column declared in Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The description is built only once, and later reads return the cached table, so
                ' the columns added here are all the base class can read or write for this record.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("LinhaMatricula", "Profissional")
                    ' Only the key column passes the two extra True arguments; the other columns
                    ' use the shorter AddColumn form.
                    t.AddColumn("Pk_LinhaMatricula", DbType.Int32, True, True)
                    t.AddColumn("DataSituacao", DbType.DateTime)
                    t.AddColumn("Fk_Matricula", DbType.Int32)
                    t.AddColumn("Fk_OfertaTurno", DbType.Int32)
                    t.AddColumn("Fk_SituacaoMatricula", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Lets instance-level base class operations use the same shared description as the static
        ''' Schema property.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_LinhaMatricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_LinhaMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_LinhaMatriculaColumn As TableSchema.TableColumn
            Get
                ' Uses a literal rather than a Columns constant, so renaming a column means
                ' changing the AddColumn call, the constant and this literal together.
                Return Schema.GetColumn("Pk_LinhaMatricula")
            End Get
        End Property

        Public Property DataSituacao As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataSituacao)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataSituacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property DataSituacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataSituacao")
            End Get
        End Property

        Public Property Fk_Matricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Matricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Matricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_MatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Matricula")
            End Get
        End Property

        Public Property Fk_OfertaTurno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_OfertaTurno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_OfertaTurno, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_OfertaTurnoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_OfertaTurno")
            End Get
        End Property

        Public Property Fk_SituacaoMatricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_SituacaoMatricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_SituacaoMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_SituacaoMatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_SituacaoMatricula")
            End Get
        End Property

        ''' <summary>
        ''' Each constant must equal the name given to AddColumn in Schema, or the typed accessors
        ''' address a column the schema does not declare.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_LinhaMatricula As String = "Pk_LinhaMatricula"
            Public Const DataSituacao As String = "DataSituacao"
            Public Const Fk_Matricula As String = "Fk_Matricula"
            Public Const Fk_OfertaTurno As String = "Fk_OfertaTurno"
            Public Const Fk_SituacaoMatricula As String = "Fk_SituacaoMatricula"
        End Class

    End Class

End Namespace
