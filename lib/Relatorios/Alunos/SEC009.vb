' Layout family Relatorios.Alunos.SEC009: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.SEC009

    ''' <summary>
    ''' Builds the SEC009 report. The constructor takes a Construtor of captions and switches plus a
    ''' _checkTurmaFinanciada flag. AddSource then supplies a pupil Formula, and three AddSubEB15
    ''' methods supply the EB15 subreport data. Construction values go through
    ''' Relatorios.Conteudo.Recebe, and data goes through AcrescentaDados.
    ''' </summary>
    Public Class Construtor

        Public Property CargosServicosAdministrativos As String
        Public Property IDRelatorio As String
        Public Property Legenda As String
        Public Property Observacoes As Object
        ''' <summary>
        ''' The four Suprime flags are plain Booleans, so they are False unless a caller sets them.
        ''' </summary>
        Public Property SuprimeEB015_1 As Boolean
        Public Property SuprimeEB015_2 As Boolean
        Public Property SuprimeIdentificacao As Boolean
        Public Property SuprimeObservacoes As Boolean
        Public Property Transferencia As String
    End Class

    Public Class Formula

        Public Property Curso As String
        Public Property DataNascimento As String
        ''' <summary>
        ''' Typed System.Drawing.Image, so the picture must already be loaded as an image before it
        ''' is assigned.
        ''' </summary>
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
            Name = "SEC009"
            DocumentName = "SEC009"
        End Sub

        ''' <summary>
        ''' Me.New() comes first, as the language requires, then rpt and the flag are passed in that
        ''' order.
        ''' </summary>
        Public Sub New(rpt As Global.Relatorios.Alunos.SEC009.Construtor, _checkTurmaFinanciada As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "rpt", rpt)
            Global.Relatorios.Conteudo.Recebe(Me, "_checkTurmaFinanciada", _checkTurmaFinanciada)
        End Sub

        Public Sub AddSource(objRep1 As Global.Relatorios.Alunos.SEC009.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "objRep1", objRep1)
        End Sub

        ''' <summary>
        ''' This method and AddSubEB15Source3 have the same body: both pass an EB15_Sec.Formula
        ''' under the key "inSource".
        ''' </summary>
        Public Sub AddSubEB15Source(inSource As Global.Relatorios.Alunos.EB15_Sec.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "inSource", inSource)
        End Sub

        Public Sub AddSubEB15Source3(inSource As Global.Relatorios.Alunos.EB15_Sec.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "inSource", inSource)
        End Sub

        ''' <summary>
        ''' Uses the same "inSource" key, this time with an EB15_Sec01.Formula.
        ''' </summary>
        Public Sub AddSubEB15_01Source(inSource As Global.Relatorios.Alunos.EB15_Sec01.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "inSource", inSource)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
