' Layout Relatorios.Profissional.P17: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Report that takes a Construtor header in the constructor. AddSource takes a list of Formula
    ''' rows and hands it to Conteudo.AcrescentaDados under the key "formulas".
    ''' </summary>
    Public Class P17
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P17"
            DocumentName = "P17"
        End Sub

        Public Sub New(cabecalho As Global.Relatorios.Profissional.P17.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        Public Sub AddSource(formulas As System.Collections.Generic.List(Of Global.Relatorios.Profissional.P17.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Class Construtor

            ''' <summary>
            ''' AnoInicioFim is typed Object, while the other header fields are String.
            ''' </summary>
            Public Property AnoInicioFim As Object
            Public Property AnoLetivo As String
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
            Public Property TituloRelatorio As String
        End Class

        ''' <summary>
        ''' One row holds Nome and NumProcesso plus four numbered Doubles in each of the Client,
        ''' Glb, SCul and Tec groups. An unset Double reads 0, so a value never filled in looks the
        ''' same as a real zero.
        ''' </summary>
        Public Class Formula

            Public Property Client1 As Double
            Public Property Client2 As Double
            Public Property Client3 As Double
            Public Property Client4 As Double
            Public Property Glb1 As Double
            Public Property Glb2 As Double
            Public Property Glb3 As Double
            Public Property Glb4 As Double
            Public Property Nome As Object
            Public Property NumProcesso As Object
            Public Property SCul1 As Double
            Public Property SCul2 As Double
            Public Property SCul3 As Double
            Public Property SCul4 As Double
            Public Property Tec1 As Double
            Public Property Tec2 As Double
            Public Property Tec3 As Double
            Public Property Tec4 As Double
        End Class
    End Class

End Namespace
