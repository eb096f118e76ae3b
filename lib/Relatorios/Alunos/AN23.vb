' Layout family Relatorios.Alunos.AN23: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN23

    ''' <summary>
    ''' All members are String except Naturalidade, which is Object, and RecetorCarta_e_EE, a
    ''' Boolean that is False unless the caller sets it.
    ''' </summary>
    Public Class Formula

        Public Property CargoDireccao As String
        Public Property Data As String
        Public Property DataPrevista As String
        Public Property Documentos As String
        Public Property Escola As String
        Public Property IDRelatorio As String
        Public Property Local As String
        Public Property Naturalidade As Object
        Public Property NumAluno As String
        Public Property NumProcesso As String
        Public Property Obs As String
        Public Property RecetorCarta_e_EE As Boolean
        Public Property Texto As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN23"
            DocumentName = "AN23"
        End Sub

        ''' <summary>
        ''' SetToReport is this report's only way in for data: the whole Formula goes to
        ''' Conteudo.Recebe under the literal key "f", copied from the parameter name.
        ''' </summary>
        Public Sub SetToReport(f As Global.Relatorios.Alunos.AN23.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub
    End Class

End Namespace
