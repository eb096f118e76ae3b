' Record class of the table TipoAbonoFamilia (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class TipoAbonoFamilium
        Inherits ActiveRecord(Of TipoAbonoFamilium)

        ''' <summary>
        ''' Built on the first read of Schema and reused by every TipoAbonoFamilium record and by
        ''' GetSchema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A new, unsaved record; MarkNew makes a later save insert a row rather than update one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key column Pk_TipoAbonoFamilia equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where columnName holds columnValue; pass one of the Columns constants.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The table is TipoAbonoFamilia while the class is TipoAbonoFamilium; the key
                    ' property and its constant use the table's spelling, and only the key gets
                    ' the two True arguments.
                    Dim t As New TableSchema.Table("TipoAbonoFamilia", "Inovar")
                    t.AddColumn("Pk_TipoAbonoFamilia", DbType.Int32, True, True)
                    t.AddColumn("Descricao", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_TipoAbonoFamilia As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_TipoAbonoFamilia)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_TipoAbonoFamilia, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_TipoAbonoFamiliaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_TipoAbonoFamilia")
            End Get
        End Property

        Public Property Descricao As String
            Get
                Return GetColumnValue(Of String)(Columns.Descricao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Descricao, value)
            End Set
        End Property

        Public Shared ReadOnly Property DescricaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Descricao")
            End Get
        End Property

        ''' <summary>
        ''' Values are reached by these names, so each must stay equal to the name in Schema and the
        ''' literal in its Column property.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_TipoAbonoFamilia As String = "Pk_TipoAbonoFamilia"
            Public Const Descricao As String = "Descricao"
        End Class

    End Class

End Namespace
