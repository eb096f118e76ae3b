' Record class of the table Matricula (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class Matricula
        Inherits ActiveRecord(Of Matricula)

        ''' <summary>
        ''' Holds the 23-column table description once Schema has built it. It is shared by every
        ''' Matricula instance.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' A record created this way is flagged as new, so its first save inserts a row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the Matricula row whose primary key is keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads the first row where columnName equals columnValue. Use a Columns constant so
            ' the name matches a registered column.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' Registers 23 columns: the key, which alone has the two True flags, then, in
                    ' alphabetical order, 8 Boolean, 2 DateTime, 10 more Int32 and 2 String
                    ' columns. _schema is assigned only after all of them are added, so a
                    ' non-Nothing field always has the full list.
                    Dim t As New TableSchema.Table("Matricula", "Regulares")
                    t.AddColumn("Pk_Matricula", DbType.Int32, True, True)
                    t.AddColumn("AlunoComEnsinoArticulado", DbType.Boolean)
                    t.AddColumn("AlunoComNEE", DbType.Boolean)
                    t.AddColumn("AlunoPIEF", DbType.Boolean)
                    t.AddColumn("Cei", DbType.Boolean)
                    ' Both DateTime columns are exposed below as Date properties. Neither has a
                    ' ...HasValue companion.
                    t.AddColumn("DataMatricula", DbType.DateTime)
                    t.AddColumn("DataSituacaoDaMatricula", DbType.DateTime)
                    t.AddColumn("EnsinoArtisticoIntegrado", DbType.Boolean)
                    t.AddColumn("EnsinoArtisticoSupletivo", DbType.Boolean)
                    t.AddColumn("EscalaoAse", DbType.Int32)
                    t.AddColumn("Fk_Aluno", DbType.Int32)
                    t.AddColumn("Fk_AnoNaTurma", DbType.Int32)
                    t.AddColumn("Fk_EncarregadoEducacao", DbType.Int32)
                    t.AddColumn("Fk_EscolaRegular", DbType.Int32)
                    t.AddColumn("Fk_Nivel", DbType.Int32)
                    t.AddColumn("Fk_SituacaoDaMatricula", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    t.AddColumn("NivelPIEF", DbType.Int32)
                    t.AddColumn("NumeroOrdemTurma", DbType.Int32)
                    t.AddColumn("Observacoes", DbType.String)
                    t.AddColumn("TemComputador", DbType.Boolean)
                    t.AddColumn("TemInternet", DbType.Boolean)
                    t.AddColumn("TransitaExtenso", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' The base ActiveRecord reads the table and columns through this override, so the lazy
            ' build also runs on the first load or save.
            Return Schema
        End Function

        Public Property Pk_Matricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Matricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Matricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_MatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Matricula")
            End Get
        End Property

        ''' <summary>
        ''' Boolean columns are read through GetColumnValue(Of Boolean). A Boolean cannot hold
        ''' Nothing, so the getter alone cannot show whether a value is absent.
        ''' </summary>
        Public Property AlunoComEnsinoArticulado As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.AlunoComEnsinoArticulado)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.AlunoComEnsinoArticulado, value)
            End Set
        End Property

        Public Shared ReadOnly Property AlunoComEnsinoArticuladoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AlunoComEnsinoArticulado")
            End Get
        End Property

        Public Property AlunoComNEE As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.AlunoComNEE)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.AlunoComNEE, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports whether AlunoComNEE actually holds a value. Only five columns have such a
        ''' companion: AlunoComNEE, Fk_EncarregadoEducacao, NumeroOrdemTurma, TemComputador and
        ''' TemInternet.
        ''' </summary>
        Public ReadOnly Property AlunoComNEEHasValue As Boolean
            Get
                Return HasColumnValue(Columns.AlunoComNEE)
            End Get
        End Property

        Public Shared ReadOnly Property AlunoComNEEColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AlunoComNEE")
            End Get
        End Property

        Public Property AlunoPIEF As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.AlunoPIEF)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.AlunoPIEF, value)
            End Set
        End Property

        Public Shared ReadOnly Property AlunoPIEFColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AlunoPIEF")
            End Get
        End Property

        Public Property Cei As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Cei)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Cei, value)
            End Set
        End Property

        Public Shared ReadOnly Property CeiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Cei")
            End Get
        End Property

        ''' <summary>
        ''' DataMatricula is typed Date and maps to the DbType.DateTime column registered in Schema.
        ''' </summary>
        Public Property DataMatricula As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataMatricula)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property DataMatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataMatricula")
            End Get
        End Property

        Public Property DataSituacaoDaMatricula As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataSituacaoDaMatricula)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataSituacaoDaMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property DataSituacaoDaMatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataSituacaoDaMatricula")
            End Get
        End Property

        Public Property EnsinoArtisticoIntegrado As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EnsinoArtisticoIntegrado)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EnsinoArtisticoIntegrado, value)
            End Set
        End Property

        Public Shared ReadOnly Property EnsinoArtisticoIntegradoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EnsinoArtisticoIntegrado")
            End Get
        End Property

        Public Property EnsinoArtisticoSupletivo As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EnsinoArtisticoSupletivo)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EnsinoArtisticoSupletivo, value)
            End Set
        End Property

        Public Shared ReadOnly Property EnsinoArtisticoSupletivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EnsinoArtisticoSupletivo")
            End Get
        End Property

        ''' <summary>
        ''' EscalaoAse is read and written as a plain Integer through the EscalaoAse constant.
        ''' </summary>
        Public Property EscalaoAse As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.EscalaoAse)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.EscalaoAse, value)
            End Set
        End Property

        Public Shared ReadOnly Property EscalaoAseColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EscalaoAse")
            End Get
        End Property

        ''' <summary>
        ''' Fk_Aluno is an Integer read through the Fk_Aluno constant. This class does not check
        ''' what value it holds.
        ''' </summary>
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

        Public Property Fk_AnoNaTurma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_AnoNaTurma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_AnoNaTurma, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_AnoNaTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_AnoNaTurma")
            End Get
        End Property

        Public Property Fk_EncarregadoEducacao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_EncarregadoEducacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EncarregadoEducacao, value)
            End Set
        End Property

        ''' <summary>
        ''' Because Fk_EncarregadoEducacao is returned as Integer, read this flag first when you
        ''' need to tell a stored number from an absent one.
        ''' </summary>
        Public ReadOnly Property Fk_EncarregadoEducacaoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_EncarregadoEducacao)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_EncarregadoEducacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_EncarregadoEducacao")
            End Get
        End Property

        ''' <summary>
        ''' No static Fk_EscolaRegularColumn accessor is declared next to this property. Code that
        ''' needs the TableColumn can call Schema.GetColumn(Columns.Fk_EscolaRegular).
        ''' </summary>
        Public Property Fk_EscolaRegular As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_EscolaRegular)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EscolaRegular, value)
            End Set
        End Property

        Public Property Fk_Nivel As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Nivel)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Nivel, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_NivelColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Nivel")
            End Get
        End Property

        ''' <summary>
        ''' Named Fk_SituacaoDaMatricula here but Fk_SituacaoMatricula in LinhaMatricula. Use each
        ''' class's own constant.
        ''' </summary>
        Public Property Fk_SituacaoDaMatricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_SituacaoDaMatricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_SituacaoDaMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_SituacaoDaMatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_SituacaoDaMatricula")
            End Get
        End Property

        ''' <summary>
        ''' EquipaPedagogicaActasTurma also has an Fk_Turma column. Each class reads its own table's
        ''' column through its own Columns constant.
        ''' </summary>
        Public Property Fk_Turma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Turma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Turma, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Turma")
            End Get
        End Property

        ''' <summary>
        ''' NivelPIEF is an Integer column, separate from the Boolean AlunoPIEF.
        ''' </summary>
        Public Property NivelPIEF As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NivelPIEF)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NivelPIEF, value)
            End Set
        End Property

        Public Shared ReadOnly Property NivelPIEFColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NivelPIEF")
            End Get
        End Property

        Public Property NumeroOrdemTurma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroOrdemTurma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroOrdemTurma, value)
            End Set
        End Property

        ''' <summary>
        ''' NumeroOrdemTurma has this presence check because its Integer getter cannot signal an
        ''' absent value.
        ''' </summary>
        Public ReadOnly Property NumeroOrdemTurmaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.NumeroOrdemTurma)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroOrdemTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroOrdemTurma")
            End Get
        End Property

        ''' <summary>
        ''' Observacoes is free text, read and written as String through the Observacoes constant.
        ''' </summary>
        Public Property Observacoes As String
            Get
                Return GetColumnValue(Of String)(Columns.Observacoes)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Observacoes, value)
            End Set
        End Property

        Public Shared ReadOnly Property ObservacoesColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Observacoes")
            End Get
        End Property

        Public Property TemComputador As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.TemComputador)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.TemComputador, value)
            End Set
        End Property

        ''' <summary>
        ''' Read this together with TemComputador: the Boolean getter cannot express a missing
        ''' value.
        ''' </summary>
        Public ReadOnly Property TemComputadorHasValue As Boolean
            Get
                Return HasColumnValue(Columns.TemComputador)
            End Get
        End Property

        Public Shared ReadOnly Property TemComputadorColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TemComputador")
            End Get
        End Property

        Public Property TemInternet As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.TemInternet)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.TemInternet, value)
            End Set
        End Property

        ''' <summary>
        ''' Same purpose as TemComputadorHasValue, applied to TemInternet.
        ''' </summary>
        Public ReadOnly Property TemInternetHasValue As Boolean
            Get
                Return HasColumnValue(Columns.TemInternet)
            End Get
        End Property

        Public Shared ReadOnly Property TemInternetColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TemInternet")
            End Get
        End Property

        ''' <summary>
        ''' TransitaExtenso is a String column of Matricula and is separate from
        ''' LinhaMatricula.TransitaAno.
        ''' </summary>
        Public Property TransitaExtenso As String
            Get
                Return GetColumnValue(Of String)(Columns.TransitaExtenso)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TransitaExtenso, value)
            End Set
        End Property

        Public Shared ReadOnly Property TransitaExtensoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TransitaExtenso")
            End Get
        End Property

        ''' <summary>
        ''' 23 constants, in the same alphabetical order as the AddColumn calls, so the two lists
        ''' can be checked side by side. Getters and setters locate values by these exact strings.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Matricula As String = "Pk_Matricula"
            Public Const AlunoComEnsinoArticulado As String = "AlunoComEnsinoArticulado"
            Public Const AlunoComNEE As String = "AlunoComNEE"
            Public Const AlunoPIEF As String = "AlunoPIEF"
            Public Const Cei As String = "Cei"
            Public Const DataMatricula As String = "DataMatricula"
            Public Const DataSituacaoDaMatricula As String = "DataSituacaoDaMatricula"
            Public Const EnsinoArtisticoIntegrado As String = "EnsinoArtisticoIntegrado"
            Public Const EnsinoArtisticoSupletivo As String = "EnsinoArtisticoSupletivo"
            Public Const EscalaoAse As String = "EscalaoAse"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const Fk_AnoNaTurma As String = "Fk_AnoNaTurma"
            Public Const Fk_EncarregadoEducacao As String = "Fk_EncarregadoEducacao"
            Public Const Fk_EscolaRegular As String = "Fk_EscolaRegular"
            Public Const Fk_Nivel As String = "Fk_Nivel"
            Public Const Fk_SituacaoDaMatricula As String = "Fk_SituacaoDaMatricula"
            Public Const Fk_Turma As String = "Fk_Turma"
            Public Const NivelPIEF As String = "NivelPIEF"
            Public Const NumeroOrdemTurma As String = "NumeroOrdemTurma"
            Public Const Observacoes As String = "Observacoes"
            Public Const TemComputador As String = "TemComputador"
            Public Const TemInternet As String = "TemInternet"
            Public Const TransitaExtenso As String = "TransitaExtenso"
        End Class

    End Class

    <Serializable>
    Public Partial Class MatriculaCollection
        Inherits ActiveList(Of Matricula, MatriculaCollection)
    End Class

End Namespace
