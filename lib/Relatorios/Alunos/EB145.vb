' Layout Relatorios.Alunos.EB145: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB145
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB145"
            DocumentName = "EB145"
        End Sub

        Public Sub New(constr As Global.Relatorios.Alunos.EB145.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constr", constr)
        End Sub

        ''' <summary>
        ''' Takes the data as Object, so no type is checked at compile time; whatever is passed goes
        ''' to Conteudo.AcrescentaDados under the key "dt".
        ''' </summary>
        Public Sub AddSource(dt As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        Public Class Construtor

            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
        End Class
    End Class

End Namespace
