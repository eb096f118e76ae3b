' Record class of the table DistribuicaoCurricular (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class DistribuicaoCurricular
        Inherits ActiveRecord(Of DistribuicaoCurricular)

        ''' <summary>
        ''' Table description shared by all DistribuicaoCurricular instances. Schema fills it on
        ''' first use.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' MarkNew sets the new-record state, so the first save of an object built this way
        ''' inserts.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' keyID is matched against Pk_DistribuicaoCurricular, the only column registered with the
        ''' key flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads the record matching columnName and columnValue. columnName should be one of the
        ''' Columns constants.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Lazy build. The first read constructs the three-column description, and later
                ' reads reuse it unchanged.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("DistribuicaoCurricular", "Profissional")
                    ' The two trailing True arguments appear on this column alone, which sets it
                    ' apart from Ano and Fk_MatrizCurricular.
                    t.AddColumn("Pk_DistribuicaoCurricular", DbType.Int32, True, True)
                    t.AddColumn("Ano", DbType.Int32)
                    t.AddColumn("Fk_MatrizCurricular", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' ActiveRecord reaches the table layout through this override. It hands back the same
        ''' cached object as the shared Schema property.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_DistribuicaoCurricular As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_DistribuicaoCurricular)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_DistribuicaoCurricular, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_DistribuicaoCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_DistribuicaoCurricular")
            End Get
        End Property

        ''' <summary>
        ''' Ano is registered as Int32 and exposed as a plain Integer.
        ''' </summary>
        Public Property Ano As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Ano)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Ano, value)
            End Set
        End Property

        Public Shared ReadOnly Property AnoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Ano")
            End Get
        End Property

        ''' <summary>
        ''' The property only stores the number. This class loads no related record from it.
        ''' </summary>
        Public Property Fk_MatrizCurricular As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_MatrizCurricular)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_MatrizCurricular, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_MatrizCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_MatrizCurricular")
            End Get
        End Property

        ''' <summary>
        ''' Name strings shared by the property accessors. A column rename must update its AddColumn
        ''' call, its constant here and its ...Column literal together.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_DistribuicaoCurricular As String = "Pk_DistribuicaoCurricular"
            Public Const Ano As String = "Ano"
            Public Const Fk_MatrizCurricular As String = "Fk_MatrizCurricular"
        End Class

    End Class

End Namespace
