' Record class of the table LinhaMatriculaNota (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class LinhaMatriculaNota
        Inherits ActiveRecord(Of LinhaMatriculaNota)

        ''' <summary>
        ''' Shared table description, created by Schema on first access and reused by every
        ''' LinhaMatriculaNota instance.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Creates a record flagged as new, so a save inserts it.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key is keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads the first row where columnName equals columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' Only two Int32 columns are registered: the key, which has the extra True
                    ' flags, and Fk_LinhaMatricula.
                    Dim t As New TableSchema.Table("LinhaMatriculaNota", "Regulares")
                    t.AddColumn("Pk_LinhaMatriculaNota", DbType.Int32, True, True)
                    t.AddColumn("Fk_LinhaMatricula", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' The base class reaches the table description through this override.
            Return Schema
        End Function

        Public Property Pk_LinhaMatriculaNota As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaNota)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_LinhaMatriculaNota, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_LinhaMatriculaNotaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_LinhaMatriculaNota")
            End Get
        End Property

        ''' <summary>
        ''' Fk_LinhaMatricula carries the same name as the key property of LinhaMatricula,
        ''' Pk_LinhaMatricula, apart from its prefix.
        ''' </summary>
        Public Property Fk_LinhaMatricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_LinhaMatricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_LinhaMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_LinhaMatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_LinhaMatricula")
            End Get
        End Property

        ''' <summary>
        ''' These two constants must match the names passed to AddColumn.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_LinhaMatriculaNota As String = "Pk_LinhaMatriculaNota"
            Public Const Fk_LinhaMatricula As String = "Fk_LinhaMatricula"
        End Class

    End Class

End Namespace
