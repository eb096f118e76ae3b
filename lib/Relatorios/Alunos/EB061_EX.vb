' Layout Relatorios.Alunos.EB061_EX: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB061_EX layout. The constructor and AddSource are the two ways it
    ''' hands content to Conteudo.
    ''' </summary>
    Public Class EB061_EX
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB061_EX"
            DocumentName = "EB061_EX"
        End Sub

        ''' <summary>
        ''' The arguments are named row and c, and those short names are the Recebe keys.
        ''' </summary>
        Public Sub New(row As Global.Relatorios.Alunos.EB061_EX.Construtor, c As Global.Relatorios.Alunos.EB061_EX.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "row", row)
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
        End Sub

        ''' <summary>
        ''' The table goes to AcrescentaDados under the key "dt0".
        ''' </summary>
        Public Sub AddSource(dt0 As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt0", dt0)
        End Sub

        ''' <summary>
        ''' Has MostraAverbamento where EB061 has MostraAvaliacaoGlobal. All four flags start False.
        ''' </summary>
        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property Intercalar As Boolean
            Public Property MostraAverbamento As Boolean
            Public Property MostraMorada As Boolean
        End Class

        ''' <summary>
        ''' Matches EB061.Construtor field for field, except that Ano is Object here and Transita is
        ''' added as a String.
        ''' </summary>
        Public Class Construtor

            Public Property AAssistidas As Integer
            Public Property ADadas As Integer
            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property APrevistas As Integer
            Public Property AulasOuDias As String
            Public Property AulasOuDiasAssistidas As String
            Public Property AulasOuDiasDadas As String
            Public Property AulasOuDiasPrevistas As String
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property EncEducacao As String
            Public Property FInjustificadas As Integer
            Public Property FJustificadas As Integer
            Public Property FTotal As Integer
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As String
            Public Property MoradaEE As String
            Public Property NomeAluno As String
            Public Property Periodo As String
            Public Property TituloDocente As Object
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
