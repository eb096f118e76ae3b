' Record class of the table Fct (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class Fct
        Inherits ActiveRecord(Of Fct)

        ''' <summary>
        ''' Maps one row of the Fct table onto a SubSonic ActiveRecord, with an integer key, an
        ''' integer Fk_HabilitacoesSecundario column and seven text columns. Schema builds the
        ''' column list once and caches it in this field. GetSchema returns that shared object to
        ''' the base class, which loads and saves against it. Each instance property reads or writes
        ''' its column by a name from Columns, while each static ...Column property looks the same
        ''' column up by a literal string. Renaming a column therefore means changing the AddColumn
        ''' call, the constant and the literal together.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record that is marked as not yet stored, so saving it writes a new row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads by primary key, so keyID is matched against Pk_Fct.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by any column; for example, New Fct(Fct.Columns.Fk_HabilitacoesSecundario, 5)
        ''' loads a row whose Fk_HabilitacoesSecundario is 5.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The table is built only while the cache is empty, so after the first call every
                ' caller gets the same object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Fct", "Identificacao")
                    ' Only the key column gets the two extra True arguments; the other eight
                    ' columns are added with just a name and a type.
                    t.AddColumn("Pk_Fct", DbType.Int32, True, True)
                    t.AddColumn("FCT10", DbType.String)
                    t.AddColumn("FCT11", DbType.String)
                    t.AddColumn("FCT12", DbType.String)
                    t.AddColumn("FinalFCT", DbType.String)
                    t.AddColumn("Fk_HabilitacoesSecundario", DbType.Int32)
                    ' The three Horas columns are text, not numbers, and their properties are
                    ' typed String, so callers must convert the values before doing any
                    ' arithmetic.
                    t.AddColumn("Horas10", DbType.String)
                    t.AddColumn("Horas11", DbType.String)
                    t.AddColumn("Horas12", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Returns the same cached table as the shared Schema property, so instance code and static
        ''' code agree on column names and types.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Typed view of the key column; the value lives in the base class's column store, not in a
        ''' field of this class.
        ''' </summary>
        Public Property Pk_Fct As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Fct)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Fct, value)
            End Set
        End Property

        ''' <summary>
        ''' Shared, so column metadata can be reached without loading a record; reading it builds
        ''' Schema first if needed.
        ''' </summary>
        Public Shared ReadOnly Property Pk_FctColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Fct")
            End Get
        End Property

        Public Property FCT10 As String
            Get
                Return GetColumnValue(Of String)(Columns.FCT10)
            End Get
            Set(value As String)
                SetColumnValue(Columns.FCT10, value)
            End Set
        End Property

        Public Shared ReadOnly Property FCT10Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FCT10")
            End Get
        End Property

        Public Property FCT11 As String
            Get
                Return GetColumnValue(Of String)(Columns.FCT11)
            End Get
            Set(value As String)
                SetColumnValue(Columns.FCT11, value)
            End Set
        End Property

        Public Shared ReadOnly Property FCT11Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FCT11")
            End Get
        End Property

        Public Property FCT12 As String
            Get
                Return GetColumnValue(Of String)(Columns.FCT12)
            End Get
            Set(value As String)
                SetColumnValue(Columns.FCT12, value)
            End Set
        End Property

        Public Shared ReadOnly Property FCT12Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FCT12")
            End Get
        End Property

        Public Property FinalFCT As String
            Get
                Return GetColumnValue(Of String)(Columns.FinalFCT)
            End Get
            Set(value As String)
                SetColumnValue(Columns.FinalFCT, value)
            End Set
        End Property

        Public Shared ReadOnly Property FinalFCTColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FinalFCT")
            End Get
        End Property

        ''' <summary>
        ''' Declared Int32 in Schema and Integer here. The getter asks GetColumnValue for Integer,
        ''' so the property type and the DbType must change together.
        ''' </summary>
        Public Property Fk_HabilitacoesSecundario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_HabilitacoesSecundario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_HabilitacoesSecundario, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_HabilitacoesSecundarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_HabilitacoesSecundario")
            End Get
        End Property

        Public Property Horas10 As String
            Get
                Return GetColumnValue(Of String)(Columns.Horas10)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Horas10, value)
            End Set
        End Property

        Public Shared ReadOnly Property Horas10Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Horas10")
            End Get
        End Property

        Public Property Horas11 As String
            Get
                Return GetColumnValue(Of String)(Columns.Horas11)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Horas11, value)
            End Set
        End Property

        Public Shared ReadOnly Property Horas11Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Horas11")
            End Get
        End Property

        Public Property Horas12 As String
            Get
                Return GetColumnValue(Of String)(Columns.Horas12)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Horas12, value)
            End Set
        End Property

        Public Shared ReadOnly Property Horas12Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Horas12")
            End Get
        End Property

        ''' <summary>
        ''' These are the column names used by every instance property. Each constant must equal the
        ''' string passed to AddColumn and to Schema.GetColumn for the same column, or the property
        ''' and the metadata lookup would refer to different columns.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Fct As String = "Pk_Fct"
            Public Const FCT10 As String = "FCT10"
            Public Const FCT11 As String = "FCT11"
            Public Const FCT12 As String = "FCT12"
            Public Const FinalFCT As String = "FinalFCT"
            Public Const Fk_HabilitacoesSecundario As String = "Fk_HabilitacoesSecundario"
            Public Const Horas10 As String = "Horas10"
            Public Const Horas11 As String = "Horas11"
            Public Const Horas12 As String = "Horas12"
        End Class

    End Class

End Namespace
