' Record class of the table EquipaPedagogicaSintese (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class EquipaPedagogicaSintese
        Inherits ActiveRecord(Of EquipaPedagogicaSintese)

        ''' <summary>
        ''' Built on the first access to Schema and then reused by every EquipaPedagogicaSintese
        ''' instance.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Starts a new, unsaved record, so saving it inserts a row.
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
                    ' Apart from the Int32 key, both registered columns are DbType.String, and
                    ' they are exposed below as String properties.
                    Dim t As New TableSchema.Table("EquipaPedagogicaSintese", "Regulares")
                    t.AddColumn("Pk_EquipaPedagogicaSintese", DbType.Int32, True, True)
                    t.AddColumn("ApreciacaoGlobal", DbType.String)
                    t.AddColumn("MedidasApoio", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' The base class uses this override to obtain the table and its columns, so it also
            ' triggers the lazy build.
            Return Schema
        End Function

        Public Property Pk_EquipaPedagogicaSintese As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaSintese)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EquipaPedagogicaSintese, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EquipaPedagogicaSinteseColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_EquipaPedagogicaSintese")
            End Get
        End Property

        ''' <summary>
        ''' EquipaPedagogicaSintesesIntercalares has columns with these same names. Each class's
        ''' properties and constants refer only to that class's own table.
        ''' </summary>
        Public Property ApreciacaoGlobal As String
            Get
                Return GetColumnValue(Of String)(Columns.ApreciacaoGlobal)
            End Get
            Set(value As String)
                SetColumnValue(Columns.ApreciacaoGlobal, value)
            End Set
        End Property

        Public Shared ReadOnly Property ApreciacaoGlobalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ApreciacaoGlobal")
            End Get
        End Property

        Public Property MedidasApoio As String
            Get
                Return GetColumnValue(Of String)(Columns.MedidasApoio)
            End Get
            Set(value As String)
                SetColumnValue(Columns.MedidasApoio, value)
            End Set
        End Property

        Public Shared ReadOnly Property MedidasApoioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MedidasApoio")
            End Get
        End Property

        ''' <summary>
        ''' These strings must equal the names given to AddColumn, because both the getters and the
        ''' setters go through them.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EquipaPedagogicaSintese As String = "Pk_EquipaPedagogicaSintese"
            Public Const ApreciacaoGlobal As String = "ApreciacaoGlobal"
            Public Const MedidasApoio As String = "MedidasApoio"
        End Class

    End Class

End Namespace
