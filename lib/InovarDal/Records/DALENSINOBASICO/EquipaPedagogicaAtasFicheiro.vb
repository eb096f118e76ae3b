' Record class of the table EquipaPedagogicaAtasFicheiro (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class EquipaPedagogicaAtasFicheiro
        Inherits ActiveRecord(Of EquipaPedagogicaAtasFicheiro)

        ''' <summary>
        ''' Table description shared by all EquipaPedagogicaAtasFicheiro objects. Schema creates it
        ''' on first use.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Produces an unsaved record, so saving it takes the insert path.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key matches keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads the first row where columnName equals columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' This table name spells "Atas" where the sibling tables spell "Actas". The
                    ' strings must match the database exactly, so keep each spelling as it stands.
                    Dim t As New TableSchema.Table("EquipaPedagogicaAtasFicheiro", "Regulares")
                    t.AddColumn("Pk_EquipaPedagogicaAtasFicheiro", DbType.Int32, True, True)
                    ' Fk_EquipaPedagogicaAta is singular and has no c, unlike
                    ' Fk_EquipaPedagogicaActas in EquipaPedagogicaActasTurma. Code that joins
                    ' these tables must use each table's own column name.
                    t.AddColumn("Fk_EquipaPedagogicaAta", DbType.Int32)
                    ' This column uses the Actas spelling inside its name, so this one record
                    ' mixes both spellings across its two foreign keys.
                    t.AddColumn("Fk_FicheirosEquipaPedagogicaActas", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' Returning the shared Schema means the base class sees the same three columns that
            ' the static ...Column accessors below look up.
            Return Schema
        End Function

        Public Property Pk_EquipaPedagogicaAtasFicheiro As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaAtasFicheiro)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EquipaPedagogicaAtasFicheiro, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EquipaPedagogicaAtasFicheiroColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_EquipaPedagogicaAtasFicheiro")
            End Get
        End Property

        Public Property Fk_EquipaPedagogicaAta As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_EquipaPedagogicaAta)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EquipaPedagogicaAta, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_EquipaPedagogicaAtaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_EquipaPedagogicaAta")
            End Get
        End Property

        Public Property Fk_FicheirosEquipaPedagogicaActas As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_FicheirosEquipaPedagogicaActas)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_FicheirosEquipaPedagogicaActas, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_FicheirosEquipaPedagogicaActasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_FicheirosEquipaPedagogicaActas")
            End Get
        End Property

        ''' <summary>
        ''' These constants are spelled exactly as registered in Schema, including the Ata versus
        ''' Actas difference between the two foreign keys.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EquipaPedagogicaAtasFicheiro As String = "Pk_EquipaPedagogicaAtasFicheiro"
            Public Const Fk_EquipaPedagogicaAta As String = "Fk_EquipaPedagogicaAta"
            Public Const Fk_FicheirosEquipaPedagogicaActas As String = "Fk_FicheirosEquipaPedagogicaActas"
        End Class

    End Class

    <Serializable>
    Public Partial Class EquipaPedagogicaAtasFicheiroCollection
        Inherits ActiveList(Of EquipaPedagogicaAtasFicheiro, EquipaPedagogicaAtasFicheiroCollection)
    End Class

End Namespace
