' Record class of the table EscolasAgrupamento (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class EscolasAgrupamento
        Inherits ActiveRecord(Of EscolasAgrupamento)

        ''' <summary>
        ''' Maps one row of the EscolasAgrupamento table, an integer key and a school name, onto a
        ''' SubSonic ActiveRecord. Schema builds the table description on first use and keeps it in
        ''' this field, so every instance and every static column accessor share one object.
        ''' GetSchema passes that object to the base class. The instance properties read and write
        ''' the row through the base class by the names held in Columns, and those names must stay
        ''' equal to the strings given to AddColumn.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Marks the record as new, so saving it adds a row instead of updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads into this instance the row whose primary key equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row whose named column holds columnValue.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("EscolasAgrupamento", "Identificacao")
                    t.AddColumn("Pk_EscolasAgrupamento", DbType.Int32, True, True)
                    t.AddColumn("NomeEscola", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_EscolasAgrupamento As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EscolasAgrupamento)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EscolasAgrupamento, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EscolasAgrupamentoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_EscolasAgrupamento")
            End Get
        End Property

        Public Property NomeEscola As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeEscola)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeEscola, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeEscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeEscola")
            End Get
        End Property

        Public NotInheritable Class Columns
            Public Const Pk_EscolasAgrupamento As String = "Pk_EscolasAgrupamento"
            Public Const NomeEscola As String = "NomeEscola"
        End Class

    End Class

End Namespace
