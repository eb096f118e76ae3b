' Record class of the table LinhaMatriculaFalta (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class LinhaMatriculaFaltum
        Inherits ActiveRecord(Of LinhaMatriculaFaltum)

        ''' <summary>
        ''' This cache is separate from LinhaMatricula's, because each record class has its own
        ''' Shared field and builds its own description.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' columnName is matched against the names in Schema, so use the Columns constants here.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The class is named LinhaMatriculaFaltum, but the table name recorded in the
                    ' description is LinhaMatriculaFalta.
                    Dim t As New TableSchema.Table("LinhaMatriculaFalta", "Profissional")
                    t.AddColumn("Pk_LinhaMatriculaFalta", DbType.Int32, True, True)
                    t.AddColumn("DataFalta", DbType.DateTime)
                    ' Holds an Int32 of the same type as LinhaMatricula.Pk_LinhaMatricula; the
                    ' description built here declares no link between the two.
                    t.AddColumn("Fk_LinhaMatricula", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Returns the shared Schema, so instance operations and static column lookups agree on the
        ''' same three columns.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_LinhaMatriculaFalta As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaFalta)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_LinhaMatriculaFalta, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_LinhaMatriculaFaltaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_LinhaMatriculaFalta")
            End Get
        End Property

        ''' <summary>
        ''' The value lives in the base class's column store under Columns.DataFalta; this class
        ''' keeps no field of its own for it.
        ''' </summary>
        Public Property DataFalta As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataFalta)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataFalta, value)
            End Set
        End Property

        Public Shared ReadOnly Property DataFaltaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataFalta")
            End Get
        End Property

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
        ''' These constants must stay identical to the AddColumn names and to the literals in the
        ''' *Column properties above.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_LinhaMatriculaFalta As String = "Pk_LinhaMatriculaFalta"
            Public Const DataFalta As String = "DataFalta"
            Public Const Fk_LinhaMatricula As String = "Fk_LinhaMatricula"
        End Class

    End Class

End Namespace
