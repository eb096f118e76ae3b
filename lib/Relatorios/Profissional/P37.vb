' Layout Relatorios.Profissional.P37: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' The report is fed in three calls. The constructor passes the header. AddSource passes a
    ''' Formula through AcrescentaDados. SetCabecalhoDaTabela passes the column titles through
    ''' Recebe, the same path as the header.
    ''' </summary>
    Public Class P37
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P37"
            DocumentName = "P37"
        End Sub

        Public Sub New(cnstr As Global.Relatorios.Profissional.P37.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cnstr", cnstr)
        End Sub

        ''' <summary>
        ''' AddSource takes a single Formula, not a list, under the key "parms".
        ''' </summary>
        Public Sub AddSource(parms As Global.Relatorios.Profissional.P37.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "parms", parms)
        End Sub

        Public Sub SetCabecalhoDaTabela(nomdisc As Global.Relatorios.Profissional.P37.NomeDisciplina)
            Global.Relatorios.Conteudo.Recebe(Me, "nomdisc", nomdisc)
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
            Public Property Titulo As String
        End Class

        ''' <summary>
        ''' ListaDados is typed Object, so the compiler checks nothing about what the caller stores
        ''' there. The nested Dados class declares no members.
        ''' </summary>
        Public Class Formula

            Public Property ListaDados As Object

            Public Class Dados
            End Class
        End Class

        ''' <summary>
        ''' Ten column titles, Disc1 to Disc10. A title left unset stays Nothing.
        ''' </summary>
        Public Class NomeDisciplina

            Public Property Disc1 As String
            Public Property Disc2 As String
            Public Property Disc3 As String
            Public Property Disc4 As String
            Public Property Disc5 As String
            Public Property Disc6 As String
            Public Property Disc7 As String
            Public Property Disc8 As String
            Public Property Disc9 As String
            Public Property Disc10 As String
        End Class
    End Class

End Namespace
