' Record class of the table T_Codigos_Postais (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class T_Codigos_Postai
        Inherits ActiveRecord(Of T_Codigos_Postai)

        ''' <summary>
        ''' Created on the first read of Schema and shared afterwards by every T_Codigos_Postai
        ''' record and by GetSchema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A record not yet in the table; MarkNew marks it new, so saving it inserts a row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key column Pk_T_Codigos_Postais equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where the named column holds columnValue; use a Columns constant so the name
        ''' matches the schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The table name ends in Postais while the class name ends in Postai; the key
                    ' property, its column and its constant follow the table name, so use
                    ' Pk_T_Codigos_Postais when loading by column.
                    Dim t As New TableSchema.Table("T_Codigos_Postais", "Inovar")
                    t.AddColumn("Pk_T_Codigos_Postais", DbType.Int32, True, True)
                    ' CP3, Codigo and Localidade are all plain string columns; only the key column
                    ' is added with the two True arguments.
                    t.AddColumn("CP3", DbType.String)
                    t.AddColumn("Codigo", DbType.String)
                    t.AddColumn("Localidade", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_T_Codigos_Postais As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_T_Codigos_Postais)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_T_Codigos_Postais, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_T_Codigos_PostaisColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_T_Codigos_Postais")
            End Get
        End Property

        Public Property CP3 As String
            Get
                Return GetColumnValue(Of String)(Columns.CP3)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CP3, value)
            End Set
        End Property

        Public Shared ReadOnly Property CP3Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CP3")
            End Get
        End Property

        Public Property Codigo As String
            Get
                Return GetColumnValue(Of String)(Columns.Codigo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Codigo, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodigoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Codigo")
            End Get
        End Property

        Public Property Localidade As String
            Get
                Return GetColumnValue(Of String)(Columns.Localidade)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Localidade, value)
            End Set
        End Property

        Public Shared ReadOnly Property LocalidadeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Localidade")
            End Get
        End Property

        ''' <summary>
        ''' Every property reads and writes its value under one of these names, so each must match
        ''' the name added in Schema and the literal in its Column property; renaming a column means
        ''' changing all three.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_T_Codigos_Postais As String = "Pk_T_Codigos_Postais"
            Public Const CP3 As String = "CP3"
            Public Const Codigo As String = "Codigo"
            Public Const Localidade As String = "Localidade"
        End Class

    End Class

End Namespace
