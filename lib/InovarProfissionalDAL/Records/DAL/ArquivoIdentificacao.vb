' Record class of the table ArquivoIdentificacao (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class ArquivoIdentificacao
        Inherits ActiveRecord(Of ArquivoIdentificacao)

        ''' <summary>
        ''' Shared and lazily filled by Schema, so all instances use one table description.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' MarkNew sets up the empty record so that saving it inserts a row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_ArquivoIdentificacao equals keyID; that is the only column added
        ''' with the two True flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by one column. For example, passing Columns.Descr and a description text loads a
        ''' row whose Descr equals that text.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("ArquivoIdentificacao", "Profissional")
                    ' Only the key column receives the extra True arguments. Descr is added with
                    ' just a name and type.
                    t.AddColumn("Pk_ArquivoIdentificacao", DbType.Int32, True, True)
                    t.AddColumn("Descr", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_ArquivoIdentificacao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_ArquivoIdentificacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ArquivoIdentificacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ArquivoIdentificacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_ArquivoIdentificacao")
            End Get
        End Property

        ''' <summary>
        ''' Descr is read and written as a string by its column-name key, with no length or content
        ''' checks here.
        ''' </summary>
        Public Property Descr As String
            Get
                Return GetColumnValue(Of String)(Columns.Descr)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Descr, value)
            End Set
        End Property

        Public Shared ReadOnly Property DescrColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Descr")
            End Get
        End Property

        ''' <summary>
        ''' The constants' values must match the names passed to AddColumn, because property access
        ''' goes by these strings.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_ArquivoIdentificacao As String = "Pk_ArquivoIdentificacao"
            Public Const Descr As String = "Descr"
        End Class

    End Class

End Namespace
