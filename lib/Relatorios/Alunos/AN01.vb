' Layout family Relatorios.Alunos.AN01: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN01

    ''' <summary>
    ''' All header values and rows travel in this one Formula, passed through SetToReport; Ciclo,
    ''' Disciplina and TipoEnsino are String while the other header fields are Object.
    ''' </summary>
    Public Class Formula

        Public Property AnoLetivo As Object
        Public Property Ciclo As String
        Public Property Classe As Object
        Public Property Disciplina As String
        Public Property Escola As Object
        Public Property Notas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN01.Formula.Dados)
        Public Property TipoEnsino As String
        Public Property Turma As Object

        ''' <summary>
        ''' Dados is one student row: three trimester groups, I, II and III, each with the same
        ''' three columns CPP, CT and MAC, plus a single CAP with no trimester prefix.
        ''' </summary>
        Public Class Dados

            Public Property CAP As Object
            Public Property I_Trimestre_CPP As Object
            Public Property I_Trimestre_CT As Object
            Public Property I_Trimestre_MAC As Object
            Public Property II_Trimestre_CPP As Object
            Public Property II_Trimestre_CT As Object
            Public Property II_Trimestre_MAC As Object
            Public Property III_Trimestre_CPP As Object
            Public Property III_Trimestre_CT As Object
            Public Property III_Trimestre_MAC As Object
            Public Property NomeAluno As Object
            Public Property Numero As Object
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN01"
            DocumentName = "AN01"
        End Sub

        ''' <summary>
        ''' Recebe gets the whole Formula under the key "f"; this is the only data path, since the
        ''' class has no constructor that takes values.
        ''' </summary>
        Public Sub SetToReport(f As Global.Relatorios.Alunos.AN01.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub
    End Class

End Namespace
