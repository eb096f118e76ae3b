' Layout family Relatorios.Alunos.CEF003N_CertificadoQualificacoes: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.CEF003N_CertificadoQualificacoes

    ''' <summary>
    ''' Header values for the certificate, declared at namespace level beside Relatorio. Every
    ''' member is String apart from the ComCabecalho flag, which is False unless set.
    ''' </summary>
    Public Class Construtor

        Public Property ComCabecalho As Boolean
        Public Property Concelho As String
        Public Property DataConclusao As String
        Public Property DataImpresso As String
        Public Property DataNascimento As String
        Public Property DesignacaoServicos As String
        Public Property IDRelatorio As String
        Public Property Localidade As String
        Public Property Nivel As String
        Public Property Nome As String
        Public Property NomeCurso As String
        Public Property NomeEscola As String
        Public Property NomeServicos As String
        Public Property NumeroIdentificacao As String
        Public Property TipoIdentificacao As String
        Public Property TipoPercurso As String
    End Class

    ''' <summary>
    ''' Report view set up in two calls: the constructor passes the Construtor under "con", then
    ''' SetToReport passes three tables, all through Conteudo.Recebe.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "CEF003N_CertificadoQualificacoes"
            DocumentName = "CEF003N_CertificadoQualificacoes"
        End Sub

        Public Sub New(con As Global.Relatorios.Alunos.CEF003N_CertificadoQualificacoes.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "con", con)
        End Sub

        ''' <summary>The subjects with their grades; the modules (UFCD) and the records of participation, when given, as tables of their own.</summary>
        Public Sub SetToReport(disciplinas As DataTable, modulos As Object, registoParticipacao As DataTable)
            ' Three Recebe calls in parameter order. modulos is Object while the other two are
            ' DataTable, so only that argument escapes the compiler's type check.
            Global.Relatorios.Conteudo.Recebe(Me, "disciplinas", disciplinas)
            Global.Relatorios.Conteudo.Recebe(Me, "modulos", modulos)
            Global.Relatorios.Conteudo.Recebe(Me, "registoParticipacao", registoParticipacao)
        End Sub
    End Class

End Namespace
