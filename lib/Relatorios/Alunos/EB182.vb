' Layout family Relatorios.Alunos.EB182: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB182

    ''' <summary>
    ''' Three types cooperate here. Construtor carries the header values of one report, Formula
    ''' carries one table row, and Relatorio is the Telerik report that receives both. The
    ''' constructor taking a Construtor chains to the parameterless one, which fixes Name and
    ''' DocumentName to "EB182". It then passes the whole object to Conteudo.Recebe under "form".
    ''' AddSource passes the Formula list to Conteudo.AcrescentaDados under "lista".
    ''' </summary>
    Public Class Construtor

        Public Property Ano As Object
        Public Property AnoInicioFim As String
        Public Property AnoLetivo As String
        Public Property CodPostal As String
        Public Property ConcelhoDataDiretor As Object
        Public Property DataXaY As String
        Public Property DiaSemanaHoraAt As Object
        Public Property DiretorTurma As Object
        Public Property EncarregadoEdu As String
        Public Property IDRelatorio As String
        Public Property Localidade As String
        Public Property Morada As String
        Public Property NomeAluno As String
        Public Property NomeCurso As String
        Public Property NumProcesso As String
        Public Property Turma As Object
    End Class

    Public Class Formula

        ''' <summary>
        ''' A list per row, so one Formula can carry any number of these strings; the property is
        ''' Nothing until a caller assigns a list.
        ''' </summary>
        Public Property DiaFalta_tipofalta As System.Collections.Generic.List(Of String)
        Public Property Disciplina As String
        ''' <summary>
        ''' The four counts cover two levels, Disciplina and Modulo, each with a total and an
        ''' injustificadas figure. Being Integer, any count left unset reads as 0 rather than
        ''' Nothing.
        ''' </summary>
        Public Property Disciplina_FaltasInjustificadas As Integer
        Public Property Disciplina_TotalFaltas As Integer
        Public Property Modulo As String
        Public Property Modulo_FaltasInjustificadas As Integer
        Public Property Modulo_TotalFaltas As Integer
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB182"
            DocumentName = "EB182"
        End Sub

        Public Sub New(form As Global.Relatorios.Alunos.EB182.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "form", form)
        End Sub

        ''' <summary>
        ''' Rows go through AcrescentaDados, while the header object went through Recebe in the
        ''' constructor.
        ''' </summary>
        Public Sub AddSource(lista As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB182.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub
    End Class

End Namespace
