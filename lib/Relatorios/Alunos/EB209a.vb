' Layout Relatorios.Alunos.EB209a: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' A Telerik report that receives its inputs in three steps. The constructor passes ctr and the
    ''' mostraLogotipoRodape flag, setToCabecalho passes the column header, and setToReport passes
    ''' the rows. Each value goes to Relatorios.Conteudo.Recebe with a key string equal to the
    ''' parameter name.
    ''' </summary>
    Public Class EB209a
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Sets Name and DocumentName to "EB209a". The second constructor chains here first, so
        ''' both are set before any value is passed on.
        ''' </summary>
        Public Sub New()
            Name = "EB209a"
            DocumentName = "EB209a"
        End Sub

        Public Sub New(ctr As Global.Relatorios.Alunos.EB209a.Construtor, mostraLogotipoRodape As Boolean)
            Me.New()
            ' The keys are plain string literals, so renaming a parameter leaves them unchanged,
            ' while editing a literal changes the key Recebe receives.
            Global.Relatorios.Conteudo.Recebe(Me, "ctr", ctr)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogotipoRodape", mostraLogotipoRodape)
        End Sub

        Public Sub setToCabecalho(rptCabecalho As Global.Relatorios.Alunos.EB209a.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "rptCabecalho", rptCabecalho)
        End Sub

        ''' <summary>
        ''' The list goes on as given under "rptData". This method neither copies nor checks it, so
        ''' an empty list or Nothing is forwarded unchanged.
        ''' </summary>
        Public Sub setToReport(rptData As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209a.Dados))
            Global.Relatorios.Conteudo.Recebe(Me, "rptData", rptData)
        End Sub

        ''' <summary>
        ''' Sixteen numbered Disciplina slots, all Object and Nothing until set. Dados exposes the
        ''' same sixteen names, but nothing here links them, so the caller must keep header slot N
        ''' and row slot N about the same subject.
        ''' </summary>
        Public Class Cabecalho

            Public Property Disciplina1 As Object
            Public Property Disciplina2 As Object
            Public Property Disciplina3 As Object
            Public Property Disciplina4 As Object
            Public Property Disciplina5 As Object
            Public Property Disciplina6 As Object
            Public Property Disciplina7 As Object
            Public Property Disciplina8 As Object
            Public Property Disciplina9 As Object
            Public Property Disciplina10 As Object
            Public Property Disciplina11 As Object
            Public Property Disciplina12 As Object
            Public Property Disciplina13 As Object
            Public Property Disciplina14 As Object
            Public Property Disciplina15 As Object
            Public Property Disciplina16 As Object
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property NomeAluno As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' One row of the list given to setToReport: Acomodacao, Grupo and GrupoMedida plus the
        ''' sixteen Disciplina slots numbered like Cabecalho.
        ''' </summary>
        Public Class Dados

            Public Property Acomodacao As Object
            Public Property Disciplina1 As Object
            Public Property Disciplina2 As Object
            Public Property Disciplina3 As Object
            Public Property Disciplina4 As Object
            Public Property Disciplina5 As Object
            Public Property Disciplina6 As Object
            Public Property Disciplina7 As Object
            Public Property Disciplina8 As Object
            Public Property Disciplina9 As Object
            Public Property Disciplina10 As Object
            Public Property Disciplina11 As Object
            Public Property Disciplina12 As Object
            Public Property Disciplina13 As Object
            Public Property Disciplina14 As Object
            Public Property Disciplina15 As Object
            Public Property Disciplina16 As Object
            Public Property Grupo As Object
            Public Property GrupoMedida As Object
            ''' <summary>
            ''' Integer, so a row whose Total is never set carries 0 rather than Nothing, unlike
            ''' every other member of this class.
            ''' </summary>
            Public Property Total As Integer
        End Class
    End Class

End Namespace
