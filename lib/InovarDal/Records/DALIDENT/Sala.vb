' Record class of the table Sala (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class Sala
        Inherits ActiveRecord(Of Sala)

        ''' <summary>
        ''' This shared definition is built on the first Schema access and then reused by all Sala
        ''' instances.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record that MarkNew flags as new, so saving it inserts a row rather
        ''' than updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the room row whose Pk_Sala equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' For example, (Columns.Abreviatura, "B1") loads a row whose Abreviatura is "B1".
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Only Pk_Sala, which carries the two True flags, and the string Abreviatura are
                ' declared.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Sala", "Identificacao")
                    t.AddColumn("Pk_Sala", DbType.Int32, True, True)
                    t.AddColumn("Abreviatura", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' ActiveRecord reads the layout through this override.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Sala As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Sala)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Sala, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_SalaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Sala")
            End Get
        End Property

        Public Property Abreviatura As String
            Get
                Return GetColumnValue(Of String)(Columns.Abreviatura)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Abreviatura, value)
            End Set
        End Property

        Public Shared ReadOnly Property AbreviaturaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Abreviatura")
            End Get
        End Property

        ''' <summary>
        ''' These names are used by the accessors. Keep them identical to the AddColumn and
        ''' GetColumn strings.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Sala As String = "Pk_Sala"
            Public Const Abreviatura As String = "Abreviatura"
        End Class

    End Class

End Namespace
