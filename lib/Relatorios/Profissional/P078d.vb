' Layout Relatorios.Profissional.P078d: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P078d". The constructor passes a Construtor to Conteudo.Recebe
    ''' under "pc4", and AddSource passes a DataTable to Conteudo.AcrescentaDados under "valor1".
    ''' </summary>
    Public Class P078d
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P078d"
            DocumentName = "P078d"
        End Sub

        Public Sub New(pc4 As Global.Relatorios.Profissional.P078d.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "pc4", pc4)
        End Sub

        Public Sub AddSource(valor1 As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor
        End Class
    End Class

End Namespace
