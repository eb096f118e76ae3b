' Layout family Relatorios.Alunos.SEC011: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.SEC011

    ''' <summary>
    ''' Builds the SEC011 report much as SEC009 does. The constructor takes a Construtor of captions
    ''' and switches plus a financiadoPoph value. AddSource then supplies one pupil Formula, and
    ''' AddSubEB15Source supplies a list of EB15_sub2 rows. This Construtor lacks SuprimeEB015_2,
    ''' names its caption Legendas rather than Legenda, and adds NivelEnsino, so it cannot stand in
    ''' for SEC009's type.
    ''' </summary>
    Public Class Construtor

        Public Property CargosServicosAdministrativos As String
        Public Property IDRelatorio As String
        Public Property Legendas As String
        Public Property NivelEnsino As String
        Public Property Observacoes As Object
        Public Property SuprimeEB015_1 As Boolean
        Public Property SuprimeIdentificacao As Boolean
        Public Property SuprimeObservacoes As Boolean
        Public Property Transferencia As String
    End Class

    Public Class Formula

        Public Property Curso As String
        Public Property DataNascimento As String
        Public Property Foto As System.Drawing.Image
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumBI As String
        Public Property NumProcesso As String
        Public Property TipoDocIdent As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "SEC011"
            DocumentName = "SEC011"
        End Sub

        ''' <summary>
        ''' financiadoPoph is typed Object, whereas SEC009's matching flag is a Boolean, so any
        ''' value compiles here.
        ''' </summary>
        Public Sub New(c As Global.Relatorios.Alunos.SEC011.Construtor, financiadoPoph As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
            Global.Relatorios.Conteudo.Recebe(Me, "financiadoPoph", financiadoPoph)
        End Sub

        Public Sub AddSource(f As Global.Relatorios.Alunos.SEC011.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "f", f)
        End Sub

        ''' <summary>
        ''' Passes the whole list in one call under the key "eb15List", not one row at a time.
        ''' </summary>
        Public Sub AddSubEB15Source(eb15List As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB15_sub2.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "eb15List", eb15List)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
