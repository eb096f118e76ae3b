' Record class of the table EquipaPedagogicaActasOutrosElementos (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class EquipaPedagogicaActasOutrosElemento
        Inherits ActiveRecord(Of EquipaPedagogicaActasOutrosElemento)

        ''' <summary>
        ''' Holds the table description that Schema builds. Because it is Shared, one object serves
        ''' every EquipaPedagogicaActasOutrosElemento instance. It stays Nothing until Schema is
        ''' first read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Flags the record as not yet stored, so a later save on it runs as an insert rather
            ' than an update.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Fills this record from the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Fills this record from the first row where columnName equals columnValue. Pass one
            ' of the names in Columns so that it matches the schema.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The field is assigned only after both columns are added, so a non-Nothing
                    ' _schema always carries the full list. Only the key column receives the two
                    ' extra True arguments.
                    Dim t As New TableSchema.Table("EquipaPedagogicaActasOutrosElementos", "Regulares")
                    t.AddColumn("Pk_EquipaPedagogicaActasOutrosElementos", DbType.Int32, True, True)
                    t.AddColumn("Fk_EquipaPedagogicaActas", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_EquipaPedagogicaActasOutrosElementos As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActasOutrosElementos)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EquipaPedagogicaActasOutrosElementos, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EquipaPedagogicaActasOutrosElementosColumn As TableSchema.TableColumn
            Get
                ' This accessor repeats the column name as a literal instead of using Columns, so
                ' renaming the column means changing it in both places.
                Return Schema.GetColumn("Pk_EquipaPedagogicaActasOutrosElementos")
            End Get
        End Property

        Public Property Fk_EquipaPedagogicaActas As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_EquipaPedagogicaActas)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EquipaPedagogicaActas, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_EquipaPedagogicaActasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_EquipaPedagogicaActas")
            End Get
        End Property

        ''' <summary>
        ''' The instance getters and setters read and write values by these exact strings. Each one
        ''' must equal a name registered in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EquipaPedagogicaActasOutrosElementos As String = "Pk_EquipaPedagogicaActasOutrosElementos"
            Public Const Fk_EquipaPedagogicaActas As String = "Fk_EquipaPedagogicaActas"
        End Class

    End Class

    <Serializable>
    Public Partial Class EquipaPedagogicaActasOutrosElementoCollection
        Inherits ActiveList(Of EquipaPedagogicaActasOutrosElemento, EquipaPedagogicaActasOutrosElementoCollection)
    End Class

End Namespace
