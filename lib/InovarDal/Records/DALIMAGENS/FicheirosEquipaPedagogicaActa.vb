' Record class of the table FicheirosEquipaPedagogicaActa (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIMAGENS
    <Serializable>
    Public Partial Class FicheirosEquipaPedagogicaActa
        Inherits ActiveRecord(Of FicheirosEquipaPedagogicaActa)

        ''' <summary>
        ''' Built on the first Schema read and shared by every FicheirosEquipaPedagogicaActa
        ''' instance.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record; because MarkNew flags it as new, its save inserts a row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_FicheirosEquipaPedagogicaActa equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' For example, (Columns.Numero, 3) loads a row whose Numero is 3. If several rows match,
        ''' only one is loaded into this object.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The second argument here is "Inovar", whereas the DALIDENT records pass
                ' "Identificacao", so this table is reached under a different name.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("FicheirosEquipaPedagogicaActa", "Inovar")
                    t.AddColumn("Pk_FicheirosEquipaPedagogicaActa", DbType.Int32, True, True)
                    t.AddColumn("Descricao", DbType.String)
                    t.AddColumn("Numero", DbType.Int32)
                    ' Although its name begins with Pk_, Pk_FicheirosEquipaPedagogicaActas is a
                    ' plain Int32 column. Only Pk_FicheirosEquipaPedagogicaActa gets the key
                    ' flags.
                    t.AddColumn("Pk_FicheirosEquipaPedagogicaActas", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' ActiveRecord takes the table layout, including the "Inovar" name, from this override.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_FicheirosEquipaPedagogicaActa As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_FicheirosEquipaPedagogicaActa)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_FicheirosEquipaPedagogicaActa, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_FicheirosEquipaPedagogicaActaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_FicheirosEquipaPedagogicaActa")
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
        ''' Numero is an ordinary Integer column, set and read with no range check in this class.
        ''' </summary>
        Public Property Numero As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Numero)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Numero, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Numero")
            End Get
        End Property

        ''' <summary>
        ''' This value is separate from the key property above. Writing it does not change
        ''' Pk_FicheirosEquipaPedagogicaActa, and the key constructor does not search by it.
        ''' </summary>
        Public Property Pk_FicheirosEquipaPedagogicaActas As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_FicheirosEquipaPedagogicaActas)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_FicheirosEquipaPedagogicaActas, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_FicheirosEquipaPedagogicaActasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_FicheirosEquipaPedagogicaActas")
            End Get
        End Property

        ''' <summary>
        ''' The singular and plural Pk_ names differ only by their final s. Confusing them would
        ''' read or write the wrong column.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_FicheirosEquipaPedagogicaActa As String = "Pk_FicheirosEquipaPedagogicaActa"
            Public Const Descricao As String = "Descricao"
            Public Const Numero As String = "Numero"
            Public Const Pk_FicheirosEquipaPedagogicaActas As String = "Pk_FicheirosEquipaPedagogicaActas"
        End Class

    End Class

    <Serializable>
    Public Partial Class FicheirosEquipaPedagogicaActaCollection
        Inherits ActiveList(Of FicheirosEquipaPedagogicaActa, FicheirosEquipaPedagogicaActaCollection)
    End Class

End Namespace
