' Record class of the table IdentExtra (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class IdentExtra
        Inherits ActiveRecord(Of IdentExtra)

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
                    Dim t As New TableSchema.Table("IdentExtra", "Identificacao")
                    t.AddColumn("Pk_IdentExtra", DbType.Int32, True, True)
                    t.AddColumn("TipoDocIdent", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_IdentExtra As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_IdentExtra)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_IdentExtra, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_IdentExtraColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_IdentExtra")
            End Get
        End Property

        Public Property TipoDocIdent As String
            Get
                Return GetColumnValue(Of String)(Columns.TipoDocIdent)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TipoDocIdent, value)
            End Set
        End Property

        Public Shared ReadOnly Property TipoDocIdentColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TipoDocIdent")
            End Get
        End Property

        Public NotInheritable Class Columns
            Public Const Pk_IdentExtra As String = "Pk_IdentExtra"
            Public Const TipoDocIdent As String = "TipoDocIdent"
        End Class

    End Class

End Namespace
