' Layout family Relatorios.Alunos.AN03: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN03

    ''' <summary>
    ''' Header fields and rows all travel in this Formula; Disciplina is String while Classe, Escola
    ''' and Turma are Object.
    ''' </summary>
    Public Class Formula

        Public Property Classe As Object
        Public Property Disciplina As String
        Public Property Escola As Object
        Public Property Notas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN03.Formula.Dados)
        Public Property Turma As Object

        ''' <summary>
        ''' Dados is one student row with Avaliacao, Nome and Numero plus 15 name/value pairs; a
        ''' pair is linked only by the shared number N in ParametroN_Nome and ParametroN_Valor, so
        ''' the caller must fill both halves for the same N.
        ''' </summary>
        Public Class Dados

            Public Property Avaliacao As Object
            Public Property Nome As Object
            Public Property Numero As Object
            Public Property Parametro1_Nome As Object
            Public Property Parametro1_Valor As Object
            Public Property Parametro2_Nome As Object
            Public Property Parametro2_Valor As Object
            Public Property Parametro3_Nome As Object
            Public Property Parametro3_Valor As Object
            Public Property Parametro4_Nome As Object
            Public Property Parametro4_Valor As Object
            Public Property Parametro5_Nome As Object
            Public Property Parametro5_Valor As Object
            Public Property Parametro6_Nome As Object
            Public Property Parametro6_Valor As Object
            Public Property Parametro7_Nome As Object
            Public Property Parametro7_Valor As Object
            Public Property Parametro8_Nome As Object
            Public Property Parametro8_Valor As Object
            Public Property Parametro9_Nome As Object
            Public Property Parametro9_Valor As Object
            Public Property Parametro10_Nome As Object
            Public Property Parametro10_Valor As Object
            Public Property Parametro11_Nome As Object
            Public Property Parametro11_Valor As Object
            Public Property Parametro12_Nome As Object
            Public Property Parametro12_Valor As Object
            Public Property Parametro13_Nome As Object
            Public Property Parametro13_Valor As Object
            Public Property Parametro14_Nome As Object
            Public Property Parametro14_Valor As Object
            Public Property Parametro15_Nome As Object
            Public Property Parametro15_Valor As Object
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN03"
            DocumentName = "AN03"
        End Sub

        ''' <summary>
        ''' Recebe gets the Formula under the key "f"; with no data-taking constructor, this call
        ''' carries every value the report receives.
        ''' </summary>
        Public Sub SetToReport(f As Global.Relatorios.Alunos.AN03.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub

        ''' <summary>
        ''' Members take the default values 0, 1 and 2; this enum is a separate type from
        ''' AN02.Relatorio.Trimestre, so values don't convert between the two without a cast.
        ''' </summary>
        Public Enum Trimestre
            I
            II
            III
        End Enum
    End Class

End Namespace
