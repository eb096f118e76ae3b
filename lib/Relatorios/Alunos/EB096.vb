' Layout Relatorios.Alunos.EB096: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB096
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB096"
            DocumentName = "EB096"
        End Sub

        ''' <summary>
        ''' Sets the names, then passes the Construtor to Recebe under "c".
        ''' </summary>
        Public Sub New(c As Global.Relatorios.Alunos.EB096.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
        End Sub

        ''' <summary>
        ''' Takes a single Formula, not a list. Each call hands that one instance to AcrescentaDados
        ''' under "valor1".
        ''' </summary>
        Public Sub AddSource(valor1 As Global.Relatorios.Alunos.EB096.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
            Public Property Turma As Object
        End Class

        ''' <summary>
        ''' All five properties are Object, so values are not typed here. Unset ones stay Nothing.
        ''' </summary>
        Public Class Formula

            Public Property Dia As Object
            Public Property Disciplina As Object
            Public Property LinhaVermelhor As Object
            Public Property Professor As Object
            Public Property Tempo As Object
        End Class
    End Class

End Namespace
