' Record class of the table Escola (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class Escola
        Inherits ActiveRecord(Of Escola)

        Private Shared _schema As TableSchema.Table

        Public Sub New()
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Escola", "Profissional")
                    t.AddColumn("Pk_Escola", DbType.Int32, True, True)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Escola As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Escola, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Escola")
            End Get
        End Property

        Public NotInheritable Class Columns
            Public Const Pk_Escola As String = "Pk_Escola"
        End Class

    End Class

End Namespace
