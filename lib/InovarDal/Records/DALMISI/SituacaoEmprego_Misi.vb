' Record class of the table SituacaoEmprego_Misi (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class SituacaoEmprego_Misi
        Inherits ActiveRecord(Of SituacaoEmprego_Misi)

        ''' <summary>
        ''' Set on the first read of Schema and reused afterwards by every SituacaoEmprego_Misi
        ''' record and by GetSchema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A record not yet stored; MarkNew marks it new so that saving it inserts a row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key column Pk_SituacaoEmprego_Misi equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where the named column holds columnValue; use a Columns constant for
        ''' columnName.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("SituacaoEmprego_Misi", "Inovar")
                    t.AddColumn("Pk_SituacaoEmprego_Misi", DbType.Int32, True, True)
                    ' The text column is named SituacaoEmp, not after the table, and the
                    ' SituacaoEmp property and constant follow that name; only the key column gets
                    ' the two True arguments.
                    t.AddColumn("SituacaoEmp", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_SituacaoEmprego_Misi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_SituacaoEmprego_Misi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_SituacaoEmprego_Misi, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_SituacaoEmprego_MisiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_SituacaoEmprego_Misi")
            End Get
        End Property

        Public Property SituacaoEmp As String
            Get
                Return GetColumnValue(Of String)(Columns.SituacaoEmp)
            End Get
            Set(value As String)
                SetColumnValue(Columns.SituacaoEmp, value)
            End Set
        End Property

        Public Shared ReadOnly Property SituacaoEmpColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SituacaoEmp")
            End Get
        End Property

        ''' <summary>
        ''' Each name must equal the one registered in Schema and the literal in the matching Column
        ''' property, since values are read and written by name.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_SituacaoEmprego_Misi As String = "Pk_SituacaoEmprego_Misi"
            Public Const SituacaoEmp As String = "SituacaoEmp"
        End Class

    End Class

End Namespace
