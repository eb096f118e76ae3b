' Layout family Relatorios.Alunos.EB171: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB171

    ''' <summary>
    ''' Each field is a string, so Dia and Hora are held as text, not as dates or times.
    ''' </summary>
    Public Class Formula
        Public Property NomeBloco As String
        Public Property Dia As String
        Public Property Hora As String
    End Class

    ''' <summary>A class, with its school, that a meeting block applies to.</summary>
    Public Class TurmaEscola
        Public Property Turma As String
        Public Property Escola As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB171"
            DocumentName = "EB171"
        End Sub

        ''' <summary>
        ''' Takes one string and, after the names are set, passes it to Conteudo.Recebe under
        ''' "nomeReduzidoRelatorio".
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
        End Sub

        ''' <summary>
        ''' Makes four separate Conteudo.AcrescentaDados calls, one per value, in the order
        ''' nomeBloco, dia, hora, item2. All four parameters are Object, so no type is checked at
        ''' compile time.
        ''' </summary>
        Public Sub AddReuniao(nomeBloco As Object, dia As Object, hora As Object, item2 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "nomeBloco", nomeBloco)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dia", dia)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "hora", hora)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "item2", item2)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
