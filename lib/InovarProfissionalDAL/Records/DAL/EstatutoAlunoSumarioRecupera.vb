' Record class of the table EstatutoAlunoSumarioRecupera (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class EstatutoAlunoSumarioRecupera
        Inherits ActiveRecord(Of EstatutoAlunoSumarioRecupera)

        ''' <summary>
        ''' Cache for the EstatutoAlunoSumarioRecupera table definition. Schema fills it on first
        ''' access, and all instances and the static column lookups share it afterwards.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' An empty record flagged by MarkNew, so a subsequent save through the ActiveRecord
            ' base creates a new row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose Pk_EstatutoAlunoSumarioRecupera equals keyID, the single column
            ' the schema marks as key.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads through LoadByParam. columnName should be one of the four Columns constants so
            ' it names a registered column.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The four-column table is built only on the first read; every later call returns
                ' the same object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("EstatutoAlunoSumarioRecupera", "Profissional")
                    ' Only the key column carries the two extra True arguments.
                    t.AddColumn("Pk_EstatutoAlunoSumarioRecupera", DbType.Int32, True, True)
                    ' The three foreign keys added next are plain Int32 columns. None of them gets
                    ' a HasValue property, so their Integer getters are the only read path.
                    t.AddColumn("Fk_LinhaMatriculaFalta", DbType.Int32)
                    t.AddColumn("Fk_Sumario", DbType.Int32)
                    t.AddColumn("Fk_TempoTipoFalta", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' Returns the shared Schema, so the ActiveRecord base and the static ...Column
            ' properties describe the table with one object.
            Return Schema
        End Function

        Public Property Pk_EstatutoAlunoSumarioRecupera As Integer
            Get
                ' Reads the key through its Columns constant; the constant, the AddColumn name and
                ' the ...Column literal must all match.
                Return GetColumnValue(Of Integer)(Columns.Pk_EstatutoAlunoSumarioRecupera)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EstatutoAlunoSumarioRecupera, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EstatutoAlunoSumarioRecuperaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_EstatutoAlunoSumarioRecupera")
            End Get
        End Property

        Public Property Fk_LinhaMatriculaFalta As Integer
            Get
                ' Integer is a value type, so this getter cannot return Nothing to signal an unset
                ' Fk_LinhaMatriculaFalta.
                Return GetColumnValue(Of Integer)(Columns.Fk_LinhaMatriculaFalta)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_LinhaMatriculaFalta, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_LinhaMatriculaFaltaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_LinhaMatriculaFalta")
            End Get
        End Property

        Public Property Fk_Sumario As Integer
            Get
                ' Fk_Sumario is read and written by name through Columns, like every other
                ' property of this record.
                Return GetColumnValue(Of Integer)(Columns.Fk_Sumario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Sumario, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_SumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Sumario")
            End Get
        End Property

        Public Property Fk_TempoTipoFalta As Integer
            Get
                ' The last of the three foreign keys, with the same Integer read path and no
                ' presence check.
                Return GetColumnValue(Of Integer)(Columns.Fk_TempoTipoFalta)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_TempoTipoFalta, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_TempoTipoFaltaColumn As TableSchema.TableColumn
            Get
                ' The literal here must equal the AddColumn name, since GetColumn finds the
                ' definition by that string.
                Return Schema.GetColumn("Fk_TempoTipoFalta")
            End Get
        End Property

        ''' <summary>
        ''' One constant for each of the four AddColumn calls in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EstatutoAlunoSumarioRecupera As String = "Pk_EstatutoAlunoSumarioRecupera"
            Public Const Fk_LinhaMatriculaFalta As String = "Fk_LinhaMatriculaFalta"
            Public Const Fk_Sumario As String = "Fk_Sumario"
            Public Const Fk_TempoTipoFalta As String = "Fk_TempoTipoFalta"
        End Class

    End Class

End Namespace
