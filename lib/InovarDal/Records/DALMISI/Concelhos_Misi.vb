' Record class of the table Concelhos_Misi (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class Concelhos_Misi
        Inherits ActiveRecord(Of Concelhos_Misi)

        ''' <summary>
        ''' Shared table description for Concelhos_Misi; it stays Nothing until Schema is read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' New record: MarkNew makes the next save insert a row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a row where columnName holds columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Builds the Table once; every later read returns the cached instance.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Concelhos_Misi", "Inovar")
                    ' Only this first column gets the two extra True flags; the other two are
                    ' added with just a name and a type.
                    t.AddColumn("Pk_Concelhos_Misi", DbType.Int32, True, True)
                    t.AddColumn("Concelho", DbType.String)
                    ' Pk_ConcelhosMISI differs from Pk_Concelhos_Misi only by the underscore and
                    ' letter case, yet they are separate integer columns.
                    t.AddColumn("Pk_ConcelhosMISI", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base takes its column mapping from here, so this returns the shared
        ''' Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Concelhos_Misi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Concelhos_Misi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Concelhos_Misi, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_Concelhos_MisiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Concelhos_Misi")
            End Get
        End Property

        Public Property Concelho As String
            Get
                Return GetColumnValue(Of String)(Columns.Concelho)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Concelho, value)
            End Set
        End Property

        Public Shared ReadOnly Property ConcelhoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Concelho")
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes Pk_ConcelhosMISI, not the first column Pk_Concelhos_Misi; the two are
        ''' easy to confuse.
        ''' </summary>
        Public Property Pk_ConcelhosMISI As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_ConcelhosMISI)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ConcelhosMISI, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ConcelhosMISIColumn As TableSchema.TableColumn
            Get
                ' Must match the AddColumn name exactly, including the capital MISI.
                Return Schema.GetColumn("Pk_ConcelhosMISI")
            End Get
        End Property

        ''' <summary>
        ''' Three names, two of them nearly alike; the accessors use these constants, so each must
        ''' equal its Schema name.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Concelhos_Misi As String = "Pk_Concelhos_Misi"
            Public Const Concelho As String = "Concelho"
            Public Const Pk_ConcelhosMISI As String = "Pk_ConcelhosMISI"
        End Class

    End Class

End Namespace
