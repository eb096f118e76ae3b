' Layout Relatorios.Alunos.EB155: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB155
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB155"
            DocumentName = "EB155"
        End Sub

        ''' <summary>
        ''' Accepts Object rather than the nested Construtor type, so any value compiles. After the
        ''' names are set, it goes to Conteudo.Recebe under the key "construtor".
        ''' </summary>
        Public Sub New(construtor As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' Passes the DataTable to Conteudo.AcrescentaDados under "_dt", a key written with a
        ''' leading underscore.
        ''' </summary>
        Public Sub AddSource(_dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "_dt", _dt)
        End Sub

        Public Class Construtor

            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property Certificacao As String
            Public Property IDRelatorio As String
            Public Property TotalFaltasPorTipo As Object
            Public Property Turma As Object
        End Class
    End Class

End Namespace
