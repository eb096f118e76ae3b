' Record class of the table Professor (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class Professor
        Inherits ActiveRecord(Of Professor)

        ''' <summary>
        ''' Shared by all Professor instances and built on the first Schema read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record that MarkNew flags as new, so saving it inserts a row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the teacher row whose Pk_Professor equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' For example, (Columns.NumeroDeProcesso, 123) loads a row whose NumeroDeProcesso is 123.
        ''' If more than one row matches, only one is held here.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Five columns are declared on first use. Pk_Professor is the only one given the
                ' two True flags.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Professor", "Identificacao")
                    t.AddColumn("Pk_Professor", DbType.Int32, True, True)
                    t.AddColumn("Nome", DbType.String)
                    t.AddColumn("NomeReduzido", DbType.String)
                    ' NumeroContribuinte and NumeroDeProcesso are declared as Int32, so their
                    ' properties carry Integer values.
                    t.AddColumn("NumeroContribuinte", DbType.Int32)
                    t.AddColumn("NumeroDeProcesso", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Professor As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Professor)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Professor, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ProfessorColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Professor")
            End Get
        End Property

        ''' <summary>
        ''' Nome and NomeReduzido are independent string columns. Changing one does not update the
        ''' other.
        ''' </summary>
        Public Property Nome As String
            Get
                Return GetColumnValue(Of String)(Columns.Nome)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Nome, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Nome")
            End Get
        End Property

        Public Property NomeReduzido As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeReduzido)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeReduzido, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeReduzidoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeReduzido")
            End Get
        End Property

        ''' <summary>
        ''' The value is read and written as Integer, matching the Int32 declared in Schema. A
        ''' number outside Integer's range cannot be passed through this property.
        ''' </summary>
        Public Property NumeroContribuinte As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroContribuinte)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroContribuinte, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroContribuinteColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroContribuinte")
            End Get
        End Property

        ''' <summary>
        ''' This is an ordinary integer column and is not flagged as a key. A lookup by it goes
        ''' through the column constructor, not the key constructor.
        ''' </summary>
        Public Property NumeroDeProcesso As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroDeProcesso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroDeProcesso, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroDeProcessoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroDeProcesso")
            End Get
        End Property

        ''' <summary>
        ''' These names are shared by the accessors and by callers. Each must match its AddColumn
        ''' string and its *Column property.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Professor As String = "Pk_Professor"
            Public Const Nome As String = "Nome"
            Public Const NomeReduzido As String = "NomeReduzido"
            Public Const NumeroContribuinte As String = "NumeroContribuinte"
            Public Const NumeroDeProcesso As String = "NumeroDeProcesso"
        End Class

    End Class

End Namespace
