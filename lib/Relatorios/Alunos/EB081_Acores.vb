' Layout family Relatorios.Alunos.EB081_Acores: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB081_Acores

    ''' <summary>
    ''' Repeats every field of the EB081 Formula and adds Ase1, Ase2 and twenty timetable strings.
    ''' For each of Segunda, Terca, Quarta, Quinta and Sexta there is an Entrada and a Saida, each
    ''' in _1 and _2 form (5 × 2 × 2 = 20). It is a separate class, not derived from the EB081 one,
    ''' so neither can stand in for the other.
    ''' </summary>
    Public Class Formula

        Public Property Ano As Object
        Public Property AnoLetivo As String
        Public Property Ase1 As String
        Public Property Ase2 As String
        Public Property Autorizacao1 As String
        Public Property Autorizacao2 As String
        Public Property Data As String
        Public Property Escola As String
        Public Property Foto1 As System.Drawing.Image
        Public Property Foto2 As System.Drawing.Image
        Public Property Localidade As String
        Public Property NomeAluno1 As String
        Public Property NomeAluno2 As String
        Public Property Num_Processo1 As String
        Public Property Num_Processo2 As String
        ''' <summary>
        ''' All twenty timetable properties are String. Times are kept as whatever text the caller
        ''' sets, and nothing here parses or checks them.
        ''' </summary>
        Public Property QuartaEntrada_1 As String
        Public Property QuartaEntrada_2 As String
        Public Property QuartaSaida_1 As String
        Public Property QuartaSaida_2 As String
        Public Property QuintaEntrada_1 As String
        Public Property QuintaEntrada_2 As String
        Public Property QuintaSaida_1 As String
        Public Property QuintaSaida_2 As String
        Public Property SegundaEntrada_1 As String
        Public Property SegundaEntrada_2 As String
        Public Property SegundaSaida_1 As String
        Public Property SegundaSaida_2 As String
        Public Property SextaEntrada_1 As String
        Public Property SextaEntrada_2 As String
        Public Property SextaSaida_1 As String
        Public Property SextaSaida_2 As String
        Public Property TercaEntrada_1 As String
        Public Property TercaEntrada_2 As String
        Public Property TercaSaida_1 As String
        Public Property TercaSaida_2 As String
        Public Property Turma As Object
        Public Property Turma1 As String
        Public Property Turma2 As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Name and DocumentName become "EB081_Acores", the namespace name, not the class name
        ''' Relatorio.
        ''' </summary>
        Public Sub New()
            Name = "EB081_Acores"
            DocumentName = "EB081_Acores"
        End Sub

        ''' <summary>
        ''' The parameter is typed Object rather than this namespace's Formula, so the compiler
        ''' accepts any value. It goes to AcrescentaDados under the key "formulario".
        ''' </summary>
        Public Sub AddSource(formulario As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulario", formulario)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
