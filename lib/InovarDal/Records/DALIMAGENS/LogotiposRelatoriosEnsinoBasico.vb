' Record class of the table LogotiposRelatoriosEnsinoBasico (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIMAGENS
    <Serializable>
    Public Partial Class LogotiposRelatoriosEnsinoBasico
        Inherits ActiveRecord(Of LogotiposRelatoriosEnsinoBasico)

        ''' <summary>
        ''' Cached table description shared by all instances; it is filled the first time Schema is
        ''' read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates a new, unsaved row: MarkNew makes the next save an insert.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a row by matching columnName against columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The Table is created once, and every later read returns the cached one.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("LogotiposRelatoriosEnsinoBasico", "Inovar")
                    ' Only this first column is given the two extra True flags; the table is
                    ' described here with just two columns.
                    t.AddColumn("Pk_LogotiposRelatoriosEnsinoBasico", DbType.Int32, True, True)
                    t.AddColumn("Fk_Escola", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Gives the ActiveRecord base the shared description it uses to map columns.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_LogotiposRelatoriosEnsinoBasico As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_LogotiposRelatoriosEnsinoBasico)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_LogotiposRelatoriosEnsinoBasico, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_LogotiposRelatoriosEnsinoBasicoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_LogotiposRelatoriosEnsinoBasico")
            End Get
        End Property

        Public Property Fk_Escola As Integer
            Get
                ' Reads Fk_Escola as an Integer through the column name held in Columns.
                Return GetColumnValue(Of Integer)(Columns.Fk_Escola)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Escola, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_EscolaColumn As TableSchema.TableColumn
            Get
                ' The literal must match the name passed to AddColumn for Fk_Escola.
                Return Schema.GetColumn("Fk_Escola")
            End Get
        End Property

        ''' <summary>
        ''' Column-name constants used by the property accessors; each must match a name in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_LogotiposRelatoriosEnsinoBasico As String = "Pk_LogotiposRelatoriosEnsinoBasico"
            Public Const Fk_Escola As String = "Fk_Escola"
        End Class

    End Class

End Namespace
