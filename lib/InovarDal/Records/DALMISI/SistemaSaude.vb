' Record class of the table SistemaSaude (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class SistemaSaude
        Inherits ActiveRecord(Of SistemaSaude)

        ''' <summary>
        ''' Created on the first read of Schema and shared from then on by every SistemaSaude record
        ''' and by GetSchema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A new, unsaved record; MarkNew makes a later save insert a row instead of updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key column Pk_SistemaSaude equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where columnName holds columnValue; columnName should be one of the Columns
        ''' constants.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("SistemaSaude", "Inovar")
                    ' Only the key column gets the two True arguments; Nome is a plain string
                    ' column.
                    t.AddColumn("Pk_SistemaSaude", DbType.Int32, True, True)
                    t.AddColumn("Nome", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_SistemaSaude As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_SistemaSaude)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_SistemaSaude, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_SistemaSaudeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_SistemaSaude")
            End Get
        End Property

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

        ''' <summary>
        ''' Used by the typed properties to reach their values; each constant must match the name
        ''' added in Schema and the literal in its Column property.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_SistemaSaude As String = "Pk_SistemaSaude"
            Public Const Nome As String = "Nome"
        End Class

    End Class

End Namespace
