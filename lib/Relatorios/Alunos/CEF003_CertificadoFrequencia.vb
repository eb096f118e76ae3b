' Layout family Relatorios.Alunos.CEF003_CertificadoFrequencia: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.CEF003_CertificadoFrequencia

    ''' <summary>
    ''' Header values. NumeroProcesso is an Integer and so 0 when unset, Concelho and NomeCurso are
    ''' Object, and the other fourteen are String.
    ''' </summary>
    Public Class Construtor

        Public Property Concelho As Object
        Public Property DataNascimento As String
        Public Property DesignacaoServicos As String
        Public Property EmailEscola As String
        Public Property FaxEscola As String
        Public Property Freguesia As String
        Public Property IDRelatorio As String
        Public Property Nome As String
        Public Property NomeCurso As Object
        Public Property NomeEscola As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NomeServicos As String
        Public Property NumeroIdentificacao As String
        Public Property NumeroProcesso As Integer
        Public Property TelfEscola As String
        Public Property TipoIdentificacao As String
    End Class

    ''' <summary>
    ''' One row of the list given to SetToReport: Nota and NumeroMod are String, while Data,
    ''' Disciplina and NomeMod are Object.
    ''' </summary>
    Public Class Formula

        Public Property Data As Object
        Public Property Disciplina As Object
        Public Property NomeMod As Object
        Public Property Nota As String
        Public Property NumeroMod As String
    End Class

    ''' <summary>
    ''' Report view set up by the constructor, which passes the Construtor under "con", and by
    ''' SetToReport for the rows.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "CEF003_CertificadoFrequencia"
            DocumentName = "CEF003_CertificadoFrequencia"
        End Sub

        Public Sub New(con As Global.Relatorios.Alunos.CEF003_CertificadoFrequencia.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "con", con)
        End Sub

        ''' <summary>
        ''' Passes the whole list through Recebe, not AcrescentaDados, under the key "lstF". No
        ''' check is made here, so Nothing or an empty list goes on as given.
        ''' </summary>
        Public Sub SetToReport(lstF As System.Collections.Generic.List(Of Global.Relatorios.Alunos.CEF003_CertificadoFrequencia.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "lstF", lstF)
        End Sub
    End Class

End Namespace
