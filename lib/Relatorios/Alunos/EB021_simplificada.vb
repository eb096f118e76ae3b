' Layout family Relatorios.Alunos.EB021_simplificada: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB021_simplificada

    ''' <summary>
    ''' Contact data passed only through the constructor, alongside the incluirDadosContactoEE flag.
    ''' ContatoEE and ParentescoEE are String; the other four fields are Object.
    ''' </summary>
    Public Class DadosEE

        Public Property CodPostalEE As Object
        Public Property ContatoEE As String
        Public Property EmailEE As Object
        Public Property MoradaEE As Object
        Public Property NomeEE As Object
        Public Property ParentescoEE As String
    End Class

    ''' <summary>
    ''' Unlike EB021, the photo here is typed System.Drawing.Image, and NISS is the only Object
    ''' field. DataNascimento is a Date and defaults to 1 January year 1.
    ''' </summary>
    Public Class Formula

        Public Property CodigoPostal As String
        Public Property DataNascimento As Date
        Public Property FotoAluno As System.Drawing.Image
        Public Property IDRelatorio As String
        Public Property Morada As String
        Public Property Nacionalidade As String
        Public Property Naturalidade As String
        Public Property NBeneficiario As String
        Public Property NFiscal As String
        Public Property NISS As Object
        Public Property NomeAluno As String
        Public Property NumDocIdent As String
        Public Property Sexo As String
        Public Property TipoDocIdent As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB021_simplificada"
            DocumentName = "EB021_simplificada"
        End Sub

        ''' <summary>
        ''' Sends the three arguments to Conteudo.Recebe in order, each under its parameter name.
        ''' dadosEE is sent even when incluirDadosContactoEE is False.
        ''' </summary>
        Public Sub New(fotografiaMaximizada As Boolean, incluirDadosContactoEE As Boolean, dadosEE As Global.Relatorios.Alunos.EB021_simplificada.DadosEE)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "fotografiaMaximizada", fotografiaMaximizada)
            Global.Relatorios.Conteudo.Recebe(Me, "incluirDadosContactoEE", incluirDadosContactoEE)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEE", dadosEE)
        End Sub

        Public Sub AddSource(f As Global.Relatorios.Alunos.EB021_simplificada.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "f", f)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
