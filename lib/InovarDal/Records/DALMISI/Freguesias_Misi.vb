' Record class of the table Freguesias_Misi (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class Freguesias_Misi
        Inherits ActiveRecord(Of Freguesias_Misi)

        ''' <summary>
        ''' Shared table description for Freguesias_Misi, created the first time Schema is read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' New record: the next save inserts rather than updates.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a row where the named column equals columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Builds once, then returns the cached Table on each later read.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Freguesias_Misi", "Inovar")
                    ' The two extra True flags go to this first column only; the other two carry
                    ' just a name and a type.
                    t.AddColumn("Pk_Freguesias_Misi", DbType.Int32, True, True)
                    t.AddColumn("Freguesia", DbType.String)
                    ' Pk_FreguesiasMISI is a separate integer column whose name differs from
                    ' Pk_Freguesias_Misi only by the underscore and letter case.
                    t.AddColumn("Pk_FreguesiasMISI", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base takes its mapping from here, so it returns the shared Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Freguesias_Misi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Freguesias_Misi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Freguesias_Misi, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_Freguesias_MisiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Freguesias_Misi")
            End Get
        End Property

        Public Property Freguesia As String
            Get
                Return GetColumnValue(Of String)(Columns.Freguesia)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Freguesia, value)
            End Set
        End Property

        Public Shared ReadOnly Property FreguesiaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Freguesia")
            End Get
        End Property

        ''' <summary>
        ''' Maps to Pk_FreguesiasMISI, the plain integer column, not the first column
        ''' Pk_Freguesias_Misi.
        ''' </summary>
        Public Property Pk_FreguesiasMISI As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_FreguesiasMISI)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_FreguesiasMISI, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_FreguesiasMISIColumn As TableSchema.TableColumn
            Get
                ' Must match the AddColumn name exactly, capital MISI included.
                Return Schema.GetColumn("Pk_FreguesiasMISI")
            End Get
        End Property

        ''' <summary>
        ''' The accessors key on these constants; the two near-identical integer names must not be
        ''' swapped.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Freguesias_Misi As String = "Pk_Freguesias_Misi"
            Public Const Freguesia As String = "Freguesia"
            Public Const Pk_FreguesiasMISI As String = "Pk_FreguesiasMISI"
        End Class

    End Class

End Namespace
