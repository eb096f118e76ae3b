' Layout Relatorios.Profissional.P078b: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P078b". The constructor passes a Construtor and portariaDAL235
    ''' to Conteudo.Recebe under "pc3" and "portariaDAL235". AddSource passes a DataTable to
    ''' Conteudo.AcrescentaDados under "valor1". Every Construtor property is String except the
    ''' MostraLicenciamento Boolean.
    ''' </summary>
    Public Class P078b
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P078b"
            DocumentName = "P078b"
        End Sub

        ''' <summary>
        ''' The Boolean goes in under its own literal key, apart from the MostraLicenciamento flag
        ''' carried inside Construtor.
        ''' </summary>
        Public Sub New(pc3 As Global.Relatorios.Profissional.P078b.Construtor, portariaDAL235 As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "pc3", pc3)
            Global.Relatorios.Conteudo.Recebe(Me, "portariaDAL235", portariaDAL235)
        End Sub

        Public Sub AddSource(valor1 As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property CargoDireccao As String
            Public Property DataConclusaoCurso As String
            Public Property DataDiploma As String
            Public Property DataMatricula As String
            Public Property DataRenovacaoMatr1 As String
            Public Property DataRenovacaoMatr2 As String
            Public Property DataTransferencia As String
            Public Property Empresa As String
            Public Property EscolaLicenciada As String
            Public Property EscolaTransferencia As String
            ''' <summary>
            ''' h_horasFCT and HorasFCT are two distinct properties. VB names ignore case, but the
            ''' h_ prefix keeps them apart, so setting one leaves the other unchanged.
            ''' </summary>
            Public Property h_horasFCT As String
            Public Property HorasFCT As String
            Public Property IDRelatorio As String
            Public Property MostraLicenciamento As Boolean
            Public Property NomePAP As String
            Public Property NotaComponenteCurricular As String
            Public Property NotaFCT As String
            Public Property NotaFinalCurso As String
            Public Property NotaFinalCursoDecLei139 As String
            Public Property NotaMCDDecLei139 As String
            Public Property NotaPAP As String
            Public Property Observacoes As String
        End Class
    End Class

End Namespace
