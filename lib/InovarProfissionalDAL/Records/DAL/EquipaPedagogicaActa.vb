' Record class of the table EquipaPedagogicaActa (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class EquipaPedagogicaActa
        Inherits ActiveRecord(Of EquipaPedagogicaActa)

        ''' <summary>
        ''' Cache for the nine-column description of EquipaPedagogicaActa. One object is shared by
        ''' all instances and built on first access to Schema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' MarkNew marks the object as unsaved, so the first save inserts.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' keyID is matched against Pk_EquipaPedagogicaActa. That is the column added with the key
        ''' flags, not the similarly named Pk_EquipaPedagogicaActas.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Looks a record up by one column's value. columnName must match a registered name, so use
        ''' the Columns constants.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Registered once; every later call returns the same table object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("EquipaPedagogicaActa", "Profissional")
                    ' Only this column carries the two extra True arguments, so it alone is the
                    ' key for LoadByKey.
                    t.AddColumn("Pk_EquipaPedagogicaActa", DbType.Int32, True, True)
                    t.AddColumn("Acta", DbType.String)
                    ' Data is registered as DateTime and read back as a VB Date.
                    t.AddColumn("Data", DbType.DateTime)
                    t.AddColumn("Fk_Presidente", DbType.Int32)
                    t.AddColumn("Fk_Secretario", DbType.Int32)
                    ' Hora is kept as a String column separate from Data. Code that needs a full
                    ' timestamp has to combine the two itself.
                    t.AddColumn("Hora", DbType.String)
                    t.AddColumn("NomeSala", DbType.String)
                    ' Numero is registered as Int32 like the other integer columns, but its
                    ' property is nullable.
                    t.AddColumn("Numero", DbType.Int32)
                    ' The name differs from the key only by a final s. It is added without the
                    ' extra True arguments, so this class treats it as an ordinary integer column.
                    t.AddColumn("Pk_EquipaPedagogicaActas", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Returns the cached Schema, so ActiveRecord and the static ...Column properties share one
        ''' description.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_EquipaPedagogicaActa As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActa)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EquipaPedagogicaActa, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EquipaPedagogicaActaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_EquipaPedagogicaActa")
            End Get
        End Property

        Public Property Acta As String
            Get
                Return GetColumnValue(Of String)(Columns.Acta)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Acta, value)
            End Set
        End Property

        Public Shared ReadOnly Property ActaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Acta")
            End Get
        End Property

        ''' <summary>
        ''' A non-nullable Date. Unlike Numero, this getter cannot return Nothing for the column.
        ''' </summary>
        Public Property Data As Date
            Get
                Return GetColumnValue(Of Date)(Columns.Data)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.Data, value)
            End Set
        End Property

        Public Shared ReadOnly Property DataColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Data")
            End Get
        End Property

        Public Property Fk_Presidente As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Presidente)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Presidente, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_PresidenteColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Presidente")
            End Get
        End Property

        Public Property Fk_Secretario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Secretario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Secretario, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_SecretarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Secretario")
            End Get
        End Property

        ''' <summary>
        ''' The time is read as free text, so this class applies no format to it.
        ''' </summary>
        Public Property Hora As String
            Get
                Return GetColumnValue(Of String)(Columns.Hora)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Hora, value)
            End Set
        End Property

        Public Shared ReadOnly Property HoraColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Hora")
            End Get
        End Property

        Public Property NomeSala As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeSala)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeSala, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeSalaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeSala")
            End Get
        End Property

        ''' <summary>
        ''' Numero is the only Integer? property in these record classes. GetColumnValue(Of
        ''' Integer?) lets the getter return Nothing, and assigning Nothing passes Nothing to
        ''' SetColumnValue.
        ''' </summary>
        Public Property Numero As Integer?
            Get
                Return GetColumnValue(Of Integer?)(Columns.Numero)
            End Get
            Set(value As Integer?)
                SetColumnValue(Columns.Numero, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Numero")
            End Get
        End Property

        ''' <summary>
        ''' Reads the Pk_EquipaPedagogicaActas column, not the key. Mixing the two names up would
        ''' read or write the wrong column.
        ''' </summary>
        Public Property Pk_EquipaPedagogicaActas As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActas)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EquipaPedagogicaActas, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EquipaPedagogicaActasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_EquipaPedagogicaActas")
            End Get
        End Property

        ''' <summary>
        ''' Nine constants, one per registered column. The two Pk_ names differ only by the trailing
        ''' s, so edit them with care.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EquipaPedagogicaActa As String = "Pk_EquipaPedagogicaActa"
            Public Const Acta As String = "Acta"
            Public Const Data As String = "Data"
            Public Const Fk_Presidente As String = "Fk_Presidente"
            Public Const Fk_Secretario As String = "Fk_Secretario"
            Public Const Hora As String = "Hora"
            Public Const NomeSala As String = "NomeSala"
            Public Const Numero As String = "Numero"
            Public Const Pk_EquipaPedagogicaActas As String = "Pk_EquipaPedagogicaActas"
        End Class

    End Class

End Namespace
