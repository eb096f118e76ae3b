' Record class of the table Empresa (the host companies of the internships: name, tax number, address, contacts and
' representative), with the columns that the program uses.
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class Empresa
        Inherits ActiveRecord(Of Empresa)

        ''' <summary>
        ''' Cached description of the Empresa table, shared by every instance and built on the first
        ''' read of Schema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Creates an unsaved company record. MarkNew makes the base class insert it on save.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' keyID is matched against Pk_Empresa, the only column declared with the extra True
            ' flags.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a company by another column. For example, New Empresa(Empresa.Columns.Nif,
            ' 123456789L) looks a company up by its tax number instead of its key.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' All ten columns are added to the local t before it is cached. A failure part
                    ' way leaves _schema Nothing, so the build is retried on the next access.
                    Dim t As New TableSchema.Table("Empresa", "Regulares")
                    t.AddColumn("Pk_Empresa", DbType.Int32, True, True)
                    t.AddColumn("DesignacaoSocial", DbType.String)
                    ' Nif is declared Int64 and exposed as Long, so values above Integer.MaxValue
                    ' (2,147,483,647) still fit. The DbType and the property type must change
                    ' together.
                    t.AddColumn("Nif", DbType.Int64)
                    t.AddColumn("Morada", DbType.String)
                    ' The postal code is held as an Int32 reference, not as text, so Morada and
                    ' Fk_CodigoPostal together make up the address.
                    t.AddColumn("Fk_CodigoPostal", DbType.Int32)
                    ' Telefone is text, so values with leading zeros or symbols are stored as
                    ' typed, which a numeric column would not allow.
                    t.AddColumn("Telefone", DbType.String)
                    t.AddColumn("Email", DbType.String)
                    t.AddColumn("RepresentanteEmpresa", DbType.String)
                    t.AddColumn("CargoRepresentante", DbType.String)
                    t.AddColumn("AreaActividade", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' Gives the base class the shared ten-column table, so loads and saves read and write
            ' exactly these columns.
            Return Schema
        End Function

        Public Property Pk_Empresa As Integer
            Get
                ' Integer key read through Columns.Pk_Empresa. The constant must match the
                ' AddColumn name in Schema.
                Return GetColumnValue(Of Integer)(Columns.Pk_Empresa)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Empresa, value)
            End Set
        End Property

        Public Property DesignacaoSocial As String
            Get
                Return GetColumnValue(Of String)(Columns.DesignacaoSocial)
            End Get
            Set(value As String)
                SetColumnValue(Columns.DesignacaoSocial, value)
            End Set
        End Property

        Public Property Nif As Long
            Get
                ' A Long getter cannot express an absent value, so check NifHasValue first when
                ' the tax number may be empty.
                Return GetColumnValue(Of Long)(Columns.Nif)
            End Get
            Set(value As Long)
                SetColumnValue(Columns.Nif, value)
            End Set
        End Property

        ''' <summary>
        ''' Asks the base class through HasColumnValue whether Nif holds a value. Only Nif and
        ''' Fk_CodigoPostal have such a check in this class.
        ''' </summary>
        Public ReadOnly Property NifHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Nif)
            End Get
        End Property

        Public Property Morada As String
            Get
                Return GetColumnValue(Of String)(Columns.Morada)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Morada, value)
            End Set
        End Property

        Public Property Fk_CodigoPostal As Integer
            Get
                ' Like Nif, the Integer result cannot show an absent postal code. Use
                ' Fk_CodigoPostalHasValue to tell the cases apart.
                Return GetColumnValue(Of Integer)(Columns.Fk_CodigoPostal)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_CodigoPostal, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports through HasColumnValue whether Fk_CodigoPostal is set, so callers can skip
        ''' looking up a postal code that is absent.
        ''' </summary>
        Public ReadOnly Property Fk_CodigoPostalHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_CodigoPostal)
            End Get
        End Property

        Public Property Telefone As String
            Get
                Return GetColumnValue(Of String)(Columns.Telefone)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Telefone, value)
            End Set
        End Property

        Public Property Email As String
            Get
                Return GetColumnValue(Of String)(Columns.Email)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Email, value)
            End Set
        End Property

        Public Property RepresentanteEmpresa As String
            Get
                Return GetColumnValue(Of String)(Columns.RepresentanteEmpresa)
            End Get
            Set(value As String)
                SetColumnValue(Columns.RepresentanteEmpresa, value)
            End Set
        End Property

        Public Property CargoRepresentante As String
            Get
                Return GetColumnValue(Of String)(Columns.CargoRepresentante)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CargoRepresentante, value)
            End Set
        End Property

        Public Property AreaActividade As String
            Get
                Return GetColumnValue(Of String)(Columns.AreaActividade)
            End Get
            Set(value As String)
                SetColumnValue(Columns.AreaActividade, value)
            End Set
        End Property

        ''' <summary>
        ''' This class has no static *Column properties. Code that needs a TableColumn must use
        ''' Schema.GetColumn with one of these constants.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Empresa As String = "Pk_Empresa"
            Public Const DesignacaoSocial As String = "DesignacaoSocial"
            Public Const Nif As String = "Nif"
            Public Const Morada As String = "Morada"
            Public Const Fk_CodigoPostal As String = "Fk_CodigoPostal"
            Public Const Telefone As String = "Telefone"
            Public Const Email As String = "Email"
            Public Const RepresentanteEmpresa As String = "RepresentanteEmpresa"
            Public Const CargoRepresentante As String = "CargoRepresentante"
            Public Const AreaActividade As String = "AreaActividade"
        End Class

    End Class

    <Serializable>
    Public Partial Class EmpresaCollection
        Inherits ActiveList(Of Empresa, EmpresaCollection)
    End Class

End Namespace
