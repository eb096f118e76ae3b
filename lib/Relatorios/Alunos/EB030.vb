' Layout Relatorios.Alunos.EB030: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Values reach Conteudo with Me and a literal key. The constructor and SetCabecalhoDaTabela
    ''' call Conteudo.Recebe, while AddSource goes through Conteudo.AcrescentaDados under
    ''' "dadosReport".
    ''' </summary>
    Public Class EB030
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB030"
            DocumentName = "EB030"
        End Sub

        ''' <summary>
        ''' construtor is typed Object, so the compiler does not require an EB030.Construtor here.
        ''' Whatever is passed goes to Conteudo.Recebe under "construtor" after Me.New() has set
        ''' Name and DocumentName.
        ''' </summary>
        Public Sub New(construtor As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        Public Sub AddSource(dadosReport As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dadosReport", dadosReport)
        End Sub

        ''' <summary>
        ''' valor1 is typed Object and goes to Conteudo.Recebe under the key "valor1".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(valor1 As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' EscondeRepetente is the only Boolean member and is False when left unset; the String and
        ''' Object members stay Nothing.
        ''' </summary>
        Public Class Construtor

            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property CicloEnsino As String
            Public Property DT As String
            Public Property Escola As Object
            Public Property EscondeRepetente As Boolean
            Public Property IDRelatorio As String
            Public Property TituloDocente As String
            Public Property Turma As Object
        End Class

        Public Class Formula
        End Class

        ''' <summary>
        ''' There are sixteen fixed Object slots, Disc1 to Disc16, so a seventeenth value has no
        ''' property to hold it.
        ''' </summary>
        Public Class NomeDisciplina

            Public Property Disc1 As Object
            Public Property Disc2 As Object
            Public Property Disc3 As Object
            Public Property Disc4 As Object
            Public Property Disc5 As Object
            Public Property Disc6 As Object
            Public Property Disc7 As Object
            Public Property Disc8 As Object
            Public Property Disc9 As Object
            Public Property Disc10 As Object
            Public Property Disc11 As Object
            Public Property Disc12 As Object
            Public Property Disc13 As Object
            Public Property Disc14 As Object
            Public Property Disc15 As Object
            Public Property Disc16 As Object
        End Class
    End Class

End Namespace
