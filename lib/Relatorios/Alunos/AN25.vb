' Layout family Relatorios.Alunos.AN25: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN25

    ''' <summary>
    ''' Holds only the ColunaCPE string, which the Relatorio constructor sends under the key "cc"
    ''' before SetToReport can send any Formula.
    ''' </summary>
    Public Class Constructor

        Public Property ColunaCPE As String
    End Class

    Public Class Formula

        Public Property Ano As String
        Public Property AnoLetivo As Object
        ''' <summary>
        ''' Formula never creates this list, so Avaliacoes stays Nothing until the caller assigns
        ''' one; Nothing and an empty list are different values.
        ''' </summary>
        Public Property Avaliacoes As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN25.Formula.Avaliacao)
        Public Property Comuna As Object
        Public Property Data As String
        Public Property DataNascimento As String
        Public Property EncarregadoEducacao As Object
        Public Property IDRelatorio As String
        Public Property Legenda As String
        Public Property Local As String
        ''' <summary>
        ''' Media and MEdiaExtenso are independent strings, so the caller fills both and nothing
        ''' here keeps them consistent.
        ''' </summary>
        Public Property Media As String
        Public Property MEdiaExtenso As String
        Public Property Municipio As String
        Public Property NomeAluno As String
        Public Property NomeEscola As Object
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property Numero As String
        Public Property NUMEROTERMO As String
        Public Property Observacoes As String
        Public Property Provincia As String
        Public Property ProvinciaEscola As String
        Public Property ResidenciaEncarregadoEducacao As Object
        Public Property Turma As String

        ''' <summary>
        ''' Each Avaliacao carries its own Disciplina. CAP, CF and CPE each pair a value with a
        ''' Boolean Negativa flag, and CT1 to CT3 each add a Faltas string to such a pair; every
        ''' flag is False unless the caller sets it.
        ''' </summary>
        Public Class Avaliacao

            Public Property CAP As Object
            Public Property CAPNegativa As Boolean
            Public Property CF As Object
            Public Property CFNegativa As Boolean
            Public Property CPE As Object
            Public Property CPENegativa As Boolean
            Public Property CT1Faltas As String
            Public Property CT1Negativa As Boolean
            Public Property CT1Notas As Object
            Public Property CT2Faltas As String
            Public Property CT2Negativa As Boolean
            Public Property CT2Notas As Object
            Public Property CT3Faltas As String
            Public Property CT3Negativa As Boolean
            Public Property CT3Notas As Object
            Public Property Disciplina As Object
        End Class
    End Class

    ''' <summary>
    ''' Data comes in two steps: the Constructor through New(cc), then the Formula through
    ''' SetToReport under the key "frm".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN25"
            DocumentName = "AN25"
        End Sub

        Public Sub New(cc As Global.Relatorios.Alunos.AN25.Constructor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cc", cc)
        End Sub

        ''' <summary>
        ''' Sends the whole Formula, with its Avaliacoes list, in a single Recebe call under the
        ''' literal key "frm".
        ''' </summary>
        Public Sub SetToReport(frm As Global.Relatorios.Alunos.AN25.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "frm", frm)
        End Sub
    End Class

End Namespace
