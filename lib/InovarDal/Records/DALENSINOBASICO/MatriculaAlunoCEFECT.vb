' Record class of the table MatriculaAlunoCEFECT (a pupil's enrolment in the work-context training of a company),
' with the columns that the program uses.
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class MatriculaAlunoCEFECT
        Inherits ActiveRecord(Of MatriculaAlunoCEFECT)

        ''' <summary>
        ''' Shared table description for every MatriculaAlunoCEFECT instance; it stays Nothing until
        ''' Schema is first read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' The record is marked new, so the base class treats it as a row still to be inserted
        ''' rather than one read from the database.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills this instance from the row whose primary key equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The table and its two columns are built only on the first read; every later read
                ' returns that same object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("MatriculaAlunoCEFECT", "Regulares")
                    ' Only the key column passes the two extra flags; the other column takes the
                    ' defaults.
                    t.AddColumn("Pk_MatriculaAlunoCEFECT", DbType.Int32, True, True)
                    t.AddColumn("Fk_Empresa", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_MatriculaAlunoCEFECT As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoCEFECT)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_MatriculaAlunoCEFECT, value)
            End Set
        End Property

        Public Property Fk_Empresa As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Empresa)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Empresa, value)
            End Set
        End Property

        ''' <summary>
        ''' The property accessors look values up by these strings, so each constant must spell the
        ''' same name as its AddColumn call in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_MatriculaAlunoCEFECT As String = "Pk_MatriculaAlunoCEFECT"
            Public Const Fk_Empresa As String = "Fk_Empresa"
        End Class

    End Class

End Namespace
