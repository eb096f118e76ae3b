' Layout Relatorios.Profissional.P110_2022_UFCD: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P110_2022_UFCD". The constructor passes a Construtor and a
    ''' Boolean to Conteudo.Recebe under "classe" and "valor2". AddRows passes a whole List of
    ''' Formula to Conteudo.AcrescentaDados under "listaCampos". Each Formula groups Modulo1 to
    ''' Modulo15, an Integer Pagina and a Dados list. Each Dados carries Nome, Numero and CF, Faltas
    ''' and Obs values numbered 1 to 15. Construtor has the same nine properties as
    ''' P110_2022.Construtor.
    ''' </summary>
    Public Class P110_2022_UFCD
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P110_2022_UFCD"
            DocumentName = "P110_2022_UFCD"
        End Sub

        Public Sub New(classe As Global.Relatorios.Profissional.P110_2022_UFCD.Construtor, valor2 As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "classe", classe)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The whole list arrives in one call, whereas P110_2022 takes one Formula per AddRow call.
        ''' </summary>
        Public Sub AddRows(listaCampos As System.Collections.Generic.List(Of Global.Relatorios.Profissional.P110_2022_UFCD.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "listaCampos", listaCampos)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property MostraLicenciamento As Boolean
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
            Public Property Periodo As String
            Public Property TituloDT As String
        End Class

        Public Class Dados

            ''' <summary>
            ''' CF, Faltas and Obs each run from 1 to 15 here, the same count as Modulo1 to
            ''' Modulo15. In P110_2022 these groups stop at 14, 13 and 14, against 12 Disciplina
            ''' properties.
            ''' </summary>
            Public Property CF1 As Object
            Public Property CF2 As Object
            Public Property CF3 As Object
            Public Property CF4 As Object
            Public Property CF5 As Object
            Public Property CF6 As Object
            Public Property CF7 As Object
            Public Property CF8 As Object
            Public Property CF9 As Object
            Public Property CF10 As Object
            Public Property CF11 As Object
            Public Property CF12 As Object
            Public Property CF13 As Object
            Public Property CF14 As Object
            Public Property CF15 As Object
            Public Property Faltas1 As Object
            Public Property Faltas2 As Object
            Public Property Faltas3 As Object
            Public Property Faltas4 As Object
            Public Property Faltas5 As Object
            Public Property Faltas6 As Object
            Public Property Faltas7 As Object
            Public Property Faltas8 As Object
            Public Property Faltas9 As Object
            Public Property Faltas10 As Object
            Public Property Faltas11 As Object
            Public Property Faltas12 As Object
            Public Property Faltas13 As Object
            Public Property Faltas14 As Object
            Public Property Faltas15 As Object
            ''' <summary>
            ''' This Dados has no CFC, PAP_CF, PAP_OBS or SITFINAL, unlike P110_2022.Dados, so code
            ''' that sets those does not compile against this type.
            ''' </summary>
            Public Property Nome As Object
            Public Property Numero As Object
            Public Property Obs1 As Object
            Public Property Obs2 As Object
            Public Property Obs3 As Object
            Public Property Obs4 As Object
            Public Property Obs5 As Object
            Public Property Obs6 As Object
            Public Property Obs7 As Object
            Public Property Obs8 As Object
            Public Property Obs9 As Object
            Public Property Obs10 As Object
            Public Property Obs11 As Object
            Public Property Obs12 As Object
            Public Property Obs13 As Object
            Public Property Obs14 As Object
            Public Property Obs15 As Object
        End Class

        Public Class Formula

            ''' <summary>
            ''' Starts as an empty list, so a new Formula's Dados is never Nothing and Add works at
            ''' once. Its element is P110_2022_UFCD.Dados, so a P110_2022.Dados row is rejected even
            ''' where names match.
            ''' </summary>
            Public Property Dados As System.Collections.Generic.List(Of Global.Relatorios.Profissional.P110_2022_UFCD.Dados) = New System.Collections.Generic.List(Of Global.Relatorios.Profissional.P110_2022_UFCD.Dados)
            ''' <summary>
            ''' Modulo1 to Modulo15 are Object, like every Dados value.
            ''' </summary>
            Public Property Modulo1 As Object
            Public Property Modulo2 As Object
            Public Property Modulo3 As Object
            Public Property Modulo4 As Object
            Public Property Modulo5 As Object
            Public Property Modulo6 As Object
            Public Property Modulo7 As Object
            Public Property Modulo8 As Object
            Public Property Modulo9 As Object
            Public Property Modulo10 As Object
            Public Property Modulo11 As Object
            Public Property Modulo12 As Object
            Public Property Modulo13 As Object
            Public Property Modulo14 As Object
            Public Property Modulo15 As Object
            ''' <summary>
            ''' Integer, so an unset Pagina is 0.
            ''' </summary>
            Public Property Pagina As Integer
        End Class
    End Class

End Namespace
