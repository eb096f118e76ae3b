' Record class of the table EquipaPedagogicaActas (the minutes of the pedagogical teams' meetings: date, time, room,
' chair, secretary, number and text), with the columns that the program uses.
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class EquipaPedagogicaActa
        Inherits ActiveRecord(Of EquipaPedagogicaActa)

        ''' <summary>
        ''' Cached description of the EquipaPedagogicaActas table, shared by all instances and built
        ''' lazily by Schema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' New, unsaved record of a meeting's minutes. MarkNew makes the base class insert it
            ' on save.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' keyID is compared with Pk_EquipaPedagogicaActas, the only column declared with the
            ' extra True flags.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Column names passed here must use the plural table spelling, as in
            ' Columns.Pk_EquipaPedagogicaActas, not the singular class name.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The table name is plural while the class is singular, and the schema lookup
                    ' depends on this exact string.
                    Dim t As New TableSchema.Table("EquipaPedagogicaActas", "Regulares")
                    t.AddColumn("Pk_EquipaPedagogicaActas", DbType.Int32, True, True)
                    ' The date and the time are separate columns. Data is a DateTime, while Hora
                    ' is free text, so code that needs one moment in time must combine them
                    ' itself.
                    t.AddColumn("Data", DbType.DateTime)
                    t.AddColumn("Hora", DbType.String)
                    t.AddColumn("Fk_Sala", DbType.Int32)
                    ' Fk_Presidente and Fk_Secretario are plain Int32 references. Unlike Fk_Sala,
                    ' they have no HasValue check in this class.
                    t.AddColumn("Fk_Presidente", DbType.Int32)
                    t.AddColumn("Fk_Secretario", DbType.Int32)
                    ' NumeroAta is text, so minute numbers are compared and sorted as strings
                    ' rather than numerically.
                    t.AddColumn("NumeroAta", DbType.String)
                    t.AddColumn("Acta", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' Returns the shared eight-column table that the base class uses for every load and
            ' save of this record.
            Return Schema
        End Function

        Public Property Pk_EquipaPedagogicaActas As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActas)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EquipaPedagogicaActas, value)
            End Set
        End Property

        Public Property Data As Date
            Get
                ' Exposed as Date to match the DbType.DateTime column declared in Schema. Both
                ' must change together.
                Return GetColumnValue(Of Date)(Columns.Data)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.Data, value)
            End Set
        End Property

        Public Property Hora As String
            Get
                Return GetColumnValue(Of String)(Columns.Hora)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Hora, value)
            End Set
        End Property

        Public Property Fk_Sala As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Sala)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Sala, value)
            End Set
        End Property

        ''' <summary>
        ''' Tells callers through HasColumnValue whether a room is recorded, since the Integer
        ''' Fk_Sala getter cannot express that absence.
        ''' </summary>
        Public ReadOnly Property Fk_SalaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Sala)
            End Get
        End Property

        Public Property Fk_Presidente As Integer
            Get
                ' Integer getter for the chair, read by the Columns constant that must match the
                ' Schema name.
                Return GetColumnValue(Of Integer)(Columns.Fk_Presidente)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Presidente, value)
            End Set
        End Property

        Public Property Fk_Secretario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Secretario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Secretario, value)
            End Set
        End Property

        Public Property NumeroAta As String
            Get
                Return GetColumnValue(Of String)(Columns.NumeroAta)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NumeroAta, value)
            End Set
        End Property

        Public Property Acta As String
            Get
                Return GetColumnValue(Of String)(Columns.Acta)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Acta, value)
            End Set
        End Property

        ''' <summary>
        ''' These constants, including the plural key name, must equal the names given to AddColumn
        ''' in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EquipaPedagogicaActas As String = "Pk_EquipaPedagogicaActas"
            Public Const Data As String = "Data"
            Public Const Hora As String = "Hora"
            Public Const Fk_Sala As String = "Fk_Sala"
            Public Const Fk_Presidente As String = "Fk_Presidente"
            Public Const Fk_Secretario As String = "Fk_Secretario"
            Public Const NumeroAta As String = "NumeroAta"
            Public Const Acta As String = "Acta"
        End Class

    End Class

    <Serializable>
    Public Partial Class EquipaPedagogicaActaCollection
        Inherits ActiveList(Of EquipaPedagogicaActa, EquipaPedagogicaActaCollection)
    End Class

End Namespace
