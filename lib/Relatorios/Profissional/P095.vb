' Layout Relatorios.Profissional.P095: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P095". The constructor passes a Construtor to Conteudo.Recebe
    ''' under "_Dados". AddSource passes a List of P095.Formula to Conteudo.AcrescentaDados under
    ''' "listaFaltasAssiduidade". Construtor mixes String fields with three Boolean flags:
    ''' MostraAssinaturas, MostraLicenciamento and SemRegistos.
    ''' </summary>
    Public Class P095
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P095"
            DocumentName = "P095"
        End Sub

        Public Sub New(_Dados As Global.Relatorios.Profissional.P095.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "_Dados", _Dados)
        End Sub

        ''' <summary>
        ''' The list is typed to P095.Formula, so a list of another layout's Formula does not
        ''' compile here.
        ''' </summary>
        Public Sub AddSource(listaFaltasAssiduidade As System.Collections.Generic.List(Of Global.Relatorios.Profissional.P095.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "listaFaltasAssiduidade", listaFaltasAssiduidade)
        End Sub

        Public Class Construtor

            Public Property Aluno As String
            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property Empresa As String
            Public Property EntreDatas As String
            Public Property EscolaLicenciada As String
            Public Property Horas As String
            Public Property MostraAssinaturas As Boolean
            Public Property MostraLicenciamento As Boolean
            Public Property NomeCurso As String
            ''' <summary>
            ''' NomeEmpresa is Object and Empresa is String. They are separate properties, and
            ''' setting one leaves the other unset.
            ''' </summary>
            Public Property NomeEmpresa As Object
            Public Property NomeMod As String
            Public Property NomeTurma As String
            Public Property SemRegistos As Boolean
        End Class

        Public Class Formula
        End Class
    End Class

End Namespace
