' Record class of the table FormacaoAcademica_Misi (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class FormacaoAcademica_Misi
        Inherits ActiveRecord(Of FormacaoAcademica_Misi)

        ''' <summary>
        ''' Shared description of the FormacaoAcademica_Misi table; it is Nothing until Schema is
        ''' first read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' A new record; MarkNew means its first save inserts.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a row by comparing one named column with columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Created on the first read only; afterwards the same Table comes back.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("FormacaoAcademica_Misi", "Inovar")
                    ' Only this first column passes the two extra True flags; FormacaoAcademica is
                    ' a plain string.
                    t.AddColumn("Pk_FormacaoAcademica_Misi", DbType.Int32, True, True)
                    t.AddColumn("FormacaoAcademica", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base reads the table and column mapping from this shared Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_FormacaoAcademica_Misi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_FormacaoAcademica_Misi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_FormacaoAcademica_Misi, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_FormacaoAcademica_MisiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_FormacaoAcademica_Misi")
            End Get
        End Property

        Public Property FormacaoAcademica As String
            Get
                ' Reads FormacaoAcademica as a String via the name in Columns.
                Return GetColumnValue(Of String)(Columns.FormacaoAcademica)
            End Get
            Set(value As String)
                SetColumnValue(Columns.FormacaoAcademica, value)
            End Set
        End Property

        Public Shared ReadOnly Property FormacaoAcademicaColumn As TableSchema.TableColumn
            Get
                ' The literal must stay equal to the AddColumn name.
                Return Schema.GetColumn("FormacaoAcademica")
            End Get
        End Property

        ''' <summary>
        ''' Names used by the accessors; change one only together with Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_FormacaoAcademica_Misi As String = "Pk_FormacaoAcademica_Misi"
            Public Const FormacaoAcademica As String = "FormacaoAcademica"
        End Class

    End Class

End Namespace
