' Layout family Relatorios.Alunos.EB002: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB002

    ''' <summary>
    ''' Header values for the EB002 report. Every field is a String, so any field left unset stays
    ''' Nothing rather than an empty string.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property EmailEscola As String
        Public Property FaxEscola As String
        Public Property IDRelatorio As String
        Public Property MoradaEscola As String
        Public Property TelfEscola As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB002"
            DocumentName = "EB002"
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor first, so Name and DocumentName are already set
        ''' when the report itself and the Construtor go to Conteudo.Recebe under the key "constr".
        ''' </summary>
        Public Sub New(constr As Global.Relatorios.Alunos.EB002.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constr", constr)
        End Sub

        Public Sub AddSource(dataSet As System.Data.DataSet)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dataSet", dataSet)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
