' Layout Relatorios.Profissional.P121: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Report with one header object. The second constructor hands the header to Conteudo.Recebe
    ''' under the key "rds". AddSource hands a DataTable to Conteudo.AcrescentaDados under the key
    ''' "dT".
    ''' </summary>
    Public Class P121
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P121"
            DocumentName = "P121"
        End Sub

        ''' <summary>
        ''' Me.New() runs first, so Name and DocumentName are already set when Recebe gets the
        ''' report. The key string is the parameter's own name.
        ''' </summary>
        Public Sub New(rds As Global.Relatorios.Profissional.P121.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "rds", rds)
        End Sub

        Public Sub AddSource(dT As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dT", dT)
        End Sub

        ''' <summary>
        ''' Every header value is a String and stays Nothing until the caller sets it.
        ''' </summary>
        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property NomeCurso As String
            Public Property NomeMod As String
        End Class
    End Class

End Namespace
