' Record class of the table Imagem (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DALIMAGENS
    <Serializable>
    Public Partial Class Imagem
        Inherits ActiveRecord(Of Imagem)

        ''' <summary>
        ''' Shared cache of the table description, built once on the first read of Schema and reused
        ''' by every Imagem.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' columnName should be a Columns constant; for the picture that is Columns.ImagemX, whose
        ''' value is the column name Imagem.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' Table Imagem in schema Inovar, with Pk_Imagem as its key column.
                    Dim t As New TableSchema.Table("Imagem", "Inovar")
                    t.AddColumn("Pk_Imagem", DbType.Int32, True, True)
                    t.AddColumn("Fk_Aluno", DbType.Int32)
                    t.AddColumn("Imagem", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Imagem As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Imagem)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Imagem, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ImagemColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Imagem")
            End Get
        End Property

        Public Property Fk_Aluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Aluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Aluno, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_AlunoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Aluno")
            End Get
        End Property

        ''' <summary>The picture's bytes (the column keeps them as base64 text); Nothing when there is none.</summary>
        Public Property ImagemX As Byte()
            Get
                ' The text is read from column Imagem, not ImagemX, because Columns.ImagemX maps
                ' the property to the real column name.
                Dim s = GetColumnValue(Of String)(Columns.ImagemX)
                ' Nothing, empty or blank text gives Nothing; otherwise the base64 is decoded, so
                ' "AQID" gives bytes 1, 2, 3, and text that is not valid base64 throws
                ' FormatException.
                Return If(String.IsNullOrWhiteSpace(s), Nothing, Convert.FromBase64String(s))
            End Get
            Set(value As Byte())
                ' Nothing is stored as Nothing; an empty array stores "", which the getter reads
                ' back as Nothing, so an empty picture and an absent one cannot be told apart.
                SetColumnValue(Columns.ImagemX, If(value Is Nothing, Nothing, Convert.ToBase64String(value)))
            End Set
        End Property

        Public Shared ReadOnly Property ImagemXColumn As TableSchema.TableColumn
            Get
                ' Named ImagemXColumn but looks up column Imagem, the same column that
                ' Columns.ImagemX names.
                Return Schema.GetColumn("Imagem")
            End Get
        End Property

        ''' <summary>
        ''' Property names and column names differ only for ImagemX; change these constants together
        ''' with the AddColumn calls.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Imagem As String = "Pk_Imagem"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const ImagemX As String = "Imagem"
        End Class

    End Class

End Namespace
