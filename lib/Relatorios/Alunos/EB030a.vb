' Layout Relatorios.Alunos.EB030a: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB030a
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB030a"
            DocumentName = "EB030a"
        End Sub

        ''' <summary>
        ''' Me.New() sets Name and DocumentName first; the filled Construtor then goes to
        ''' Conteudo.Recebe under the key "valor1".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB030a.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' The two calls run in a fixed order. data goes to Conteudo.AcrescentaDados under "data",
        ''' then mostraAss goes to Conteudo.Recebe under "mostraAss", so every AddSource call sends
        ''' the flag again with its data.
        ''' </summary>
        Public Sub AddSource(data As Object, mostraAss As Boolean)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "data", data)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraAss", mostraAss)
        End Sub

        Public Sub SetCabecalhoDaTabela(valor1 As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' DT and TituloDocente are typed Object here, so any value compiles for them; the other
        ''' text members are String.
        ''' </summary>
        Public Class Construtor

            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property cargoDiretor As String
            Public Property CicloEnsino As String
            Public Property DT As Object
            Public Property Escola As Object
            Public Property IDRelatorio As String
            Public Property TituloDocente As Object
            Public Property Turma As Object
        End Class
    End Class

End Namespace
