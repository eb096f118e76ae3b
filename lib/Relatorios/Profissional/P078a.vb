' Layout Relatorios.Profissional.P078a: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P078a" from one Construtor, which the constructor passes to
    ''' Conteudo.Recebe under "pc". Tables go to Conteudo.AcrescentaDados under "valor1" through
    ''' AddSource. Construtor holds text header fields plus two numbered groups typed Object,
    ''' Disciplina1 to Disciplina6 and NF_Disc1 to NF_Disc6.
    ''' </summary>
    Public Class P078a
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P078a"
            DocumentName = "P078a"
        End Sub

        ''' <summary>
        ''' Chains to New first, as VB requires, so the report is named before pc is handed over.
        ''' </summary>
        Public Sub New(pc As Global.Relatorios.Profissional.P078a.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "pc", pc)
        End Sub

        Public Sub AddSource(valor1 As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property ConcelhoNaturalidade As String
            Public Property ConcelhoResidencia As String
            Public Property DataNascimento As String
            ''' <summary>
            ''' The class has exactly six DisciplinaN and six NF_DiscN properties. Adding a seventh
            ''' of either means declaring a new property, since no collection holds them.
            ''' </summary>
            Public Property Disciplina1 As Object
            Public Property Disciplina2 As Object
            Public Property Disciplina3 As Object
            Public Property Disciplina4 As Object
            Public Property Disciplina5 As Object
            Public Property Disciplina6 As Object
            ''' <summary>
            ''' FotoAluno is Object here, whereas P078c.Formula declares FotoAluno as
            ''' System.Drawing.Image.
            ''' </summary>
            Public Property FotoAluno As Object
            Public Property FreguesiaNaturalidade As String
            Public Property NF_Disc1 As Object
            Public Property NF_Disc2 As Object
            Public Property NF_Disc3 As Object
            Public Property NF_Disc4 As Object
            Public Property NF_Disc5 As Object
            Public Property NF_Disc6 As Object
            Public Property NomeAluno As Object
            Public Property NomeCurso As String
            Public Property NomeMae As String
            Public Property NomePai As String
            Public Property NumeroIdentificacao As String
            Public Property NumProcesso As String
            Public Property ResidenciaAluno As String
            Public Property TelefoneAluno As String
            Public Property TipoIdentificacao As String
        End Class
    End Class

End Namespace
