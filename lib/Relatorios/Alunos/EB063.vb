' Layout Relatorios.Alunos.EB063: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB063 layout. All of its content arrives through one Construtor in the
    ''' constructor.
    ''' </summary>
    Public Class EB063
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB063"
            DocumentName = "EB063"
        End Sub

        ''' <summary>
        ''' The Construtor goes to Recebe under the key "constr".
        ''' </summary>
        Public Sub New(constr As Global.Relatorios.Alunos.EB063.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constr", constr)
        End Sub

        ''' <summary>
        ''' Every field is String except LocalidadeAluno, which is Object, and NumProcesso, which is
        ''' Integer and reads 0 when unset. DataNascimento is plain text, so its format is whatever
        ''' the caller writes.
        ''' </summary>
        Public Class Construtor

            Public Property AndarAluno As String
            Public Property AnoLetivo As String
            Public Property CodigoPostalAluno As String
            Public Property ConcelhoAluno As String
            Public Property DataNascimento As String
            Public Property EstabelecimentoEnsino As String
            Public Property IDRelatorio As String
            Public Property LocalidadeAluno As Object
            Public Property MoradaAluno As String
            Public Property Naturalidade As String
            Public Property NivelEnsino As String
            Public Property NomeAluno As String
            Public Property NomeMae As String
            Public Property NomePai As String
            Public Property NumBI_Cedula As String
            Public Property NumLote As String
            Public Property NumProcesso As Integer
        End Class
    End Class

End Namespace
