' Layout family Relatorios.Alunos.SEC006: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.SEC006

    ''' <summary>
    ''' Gathers one pupil's identity, course, PAT and final-average fields for the SEC006 report.
    ''' Relatorio's constructor and its three Set methods pass Boolean switches or data to
    ''' Relatorios.Conteudo.Recebe, each under its parameter name. No method here takes a Formula.
    ''' SetToReport receives its data as Object, so callers may hand over a Formula or any other
    ''' value, and the compiler cannot check which.
    ''' </summary>
    Public Class Formula

        Public Property CargoDireccao As String
        Public Property CargoServicosAdmin As String
        Public Property ClassificacaoFinalPAT As String
        ''' <summary>
        ''' Concelho, Data, DataPAT, Distrito, IdentifPAT and Naturalidade are typed Object, so the
        ''' compiler accepts any value in them.
        ''' </summary>
        Public Property Concelho As Object
        Public Property Curso As String
        Public Property Data As Object
        Public Property DataDiploma As String
        Public Property DataPAT As Object
        Public Property Distrito As Object
        Public Property IdentifPAT As Object
        Public Property MediaFinalCurso As String
        Public Property Naturalidade As Object
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumProcessAluno As String
        Public Property Prova As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "SEC006"
            DocumentName = "SEC006"
        End Sub

        ''' <summary>
        ''' Me.New() runs first so the report's names are in place before valor1 is passed on.
        ''' </summary>
        Public Sub New(valor1 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub SetMostraData(mostraData As Boolean)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraData", mostraData)
        End Sub

        Public Sub SetTecnologicoEMedia(cursoSemEducacaoFisica As Boolean, mostraMedia As Boolean)
            Global.Relatorios.Conteudo.Recebe(Me, "cursoSemEducacaoFisica", cursoSemEducacaoFisica)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraMedia", mostraMedia)
        End Sub

        ''' <summary>
        ''' Both values go through Recebe, with the keys spelled exactly as the parameter names.
        ''' </summary>
        Public Sub SetToReport(listadados As Object, mostraAssinatuas As Boolean)
            Global.Relatorios.Conteudo.Recebe(Me, "listadados", listadados)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraAssinatuas", mostraAssinatuas)
        End Sub
    End Class

End Namespace
