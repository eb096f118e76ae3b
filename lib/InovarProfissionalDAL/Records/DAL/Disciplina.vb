' Record class of the table Disciplina (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class Disciplina
        Inherits ActiveRecord(Of Disciplina)

        ''' <summary>
        ''' Cache for the table description, shared by every Disciplina instance. It stays Nothing
        ''' until Schema is first read, and nothing here resets it afterwards.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' MarkNew flags the record as not yet stored, so a later ActiveRecord save inserts a row
        ''' rather than updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills this instance from the row whose key matches keyID, which is Pk_Disciplina, the
        ''' column given the extra flags in Schema.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by an arbitrary column match. Pass a Columns constant so the name is spelled
        ''' exactly as it is registered in Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' This runs only on the first read. Every later call returns the same cached
                    ' table object.
                    Dim t As New TableSchema.Table("Disciplina", "Profissional")
                    ' Only the key column passes the two extra True arguments; the other columns
                    ' use the shorter form.
                    t.AddColumn("Pk_Disciplina", DbType.Int32, True, True)
                    t.AddColumn("NomeExtenso", DbType.String)
                    t.AddColumn("Sigla", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Disciplina As Integer
            Get
                ' The getter and setter both key on the Columns constant. A renamed column
                ' therefore needs its AddColumn name, the constant and the literal in
                ' Pk_DisciplinaColumn changed together.
                Return GetColumnValue(Of Integer)(Columns.Pk_Disciplina)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Disciplina, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_DisciplinaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Disciplina")
            End Get
        End Property

        Public Property NomeExtenso As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeExtenso)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeExtenso, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeExtensoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeExtenso")
            End Get
        End Property

        Public Property Sigla As String
            Get
                Return GetColumnValue(Of String)(Columns.Sigla)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Sigla, value)
            End Set
        End Property

        Public Shared ReadOnly Property SiglaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Sigla")
            End Get
        End Property

        ''' <summary>
        ''' Compile-time column names used by the accessors above. Callers can pass them to the
        ''' column-and-value constructor.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Disciplina As String = "Pk_Disciplina"
            Public Const NomeExtenso As String = "NomeExtenso"
            Public Const Sigla As String = "Sigla"
        End Class

    End Class

End Namespace
