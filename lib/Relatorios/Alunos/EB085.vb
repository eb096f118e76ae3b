' Layout Relatorios.Alunos.EB085: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB085
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB085"
            DocumentName = "EB085"
        End Sub

        Public Sub New(oConstrutor As Global.Relatorios.Alunos.EB085.Construtor, isCeis As Boolean, txtTitulo As String, comSabado As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "oConstrutor", oConstrutor)
            Global.Relatorios.Conteudo.Recebe(Me, "isCeis", isCeis)
            Global.Relatorios.Conteudo.Recebe(Me, "txtTitulo", txtTitulo)
            Global.Relatorios.Conteudo.Recebe(Me, "comSabado", comSabado)
        End Sub

        Public Sub AddSource(list As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "list", list)
        End Sub

        Public Sub SetCabecalhoDaTabela(cabecalhoDias As Global.Relatorios.Alunos.EB085.CabecalhoDias)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoDias", cabecalhoDias)
        End Sub

        Public Class CabecalhoDias
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
            Public Property Turma As String
        End Class

        Public Class Formula

            Public Property DecimoDia As Double
            Public Property DecimoNonoDia As Double
            Public Property DecimoOitavoDia As Double
            Public Property DecimoPrimeiroDia As Double
            Public Property DecimoQuartoDia As Double
            Public Property DecimoQuintoDia As Double
            Public Property DecimoSegundoDia As Double
            Public Property DecimoSetimoDia As Double
            Public Property DecimoSextoDia As Double
            Public Property DecimoTerceiroDia As Double
            Public Property NonoDia As Double
            Public Property NumeroProcesso As Object
            Public Property OitavoDia As Double
            Public Property PrimeiroDia As Double
            Public Property Processo As Object
            Public Property QuartoDia As Double
            Public Property QuintoDia As Double
            Public Property SegundoDia As Double
            Public Property SetimoDia As Double
            Public Property SextoDia As Double
            Public Property TerceiroDia As Double
            Public Property VigesimoDia As Double
            Public Property VigesimoPrimeiroDia As Double
            Public Property VigesimoSegundoDia As Double
            Public Property VigesimoTerceiroDia As Double
        End Class
    End Class

End Namespace
