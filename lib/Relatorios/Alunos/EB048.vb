' Layout Relatorios.Alunos.EB048: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB048: after New() sets Name and DocumentName, the two-argument
    ''' constructor hands a Construtor and a Cabecalho to Conteudo.Recebe, and AddSource passes a
    ''' list of Formula rows to Conteudo.AcrescentaDados under the key listaMapa.
    ''' </summary>
    Public Class EB048
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB048"
            DocumentName = "EB048"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB048.Construtor, c As Global.Relatorios.Alunos.EB048.Cabecalho)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
        End Sub

        Public Sub AddSource(listaMapa As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB048.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "listaMapa", listaMapa)
        End Sub

        ''' <summary>
        ''' The Grupo and Nota entries for Bas and PriCiclo are Strings, while the three Sec entries
        ''' are Object, so they accept a value of any type.
        ''' </summary>
        Public Class Cabecalho

            Public Property Grupo1Bas As String
            Public Property Grupo1PriCiclo As String
            Public Property Grupo1Sec As Object
            Public Property Grupo2Bas As String
            Public Property Grupo2PriCiclo As String
            Public Property Grupo2Sec As Object
            Public Property Grupo3Bas As String
            Public Property Grupo3PriCiclo As String
            Public Property Grupo3Sec As Object
            Public Property Nota1PriCiclo As String
            Public Property Nota2PriCiclo As String
            Public Property Nota3PriCiclo As String
            Public Property Nota4PriCiclo As String
            Public Property Nota5PriCiclo As String
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
        End Class

        Public Class Formula

            Public Property Ano As Object
            ''' <summary>
            ''' IsPrimeiroCiclo and IsSecundario are independent Booleans; both default to False,
            ''' and nothing here stops both from being True.
            ''' </summary>
            Public Property IsPrimeiroCiclo As Boolean
            Public Property IsSecundario As Boolean
            ''' <summary>
            ''' Unlike the Object Nota fields of EB047, these are Doubles, so an unset Nota property
            ''' reads 0 rather than Nothing.
            ''' </summary>
            Public Property Nota1 As Double
            Public Property Nota2 As Double
            Public Property Nota3 As Double
            Public Property Nota4 As Double
            Public Property Nota5 As Double
            Public Property NotasNegativas As Double
            Public Property NotasPositivas As Double
            Public Property NotasSucesso As Double
            Public Property Periodo As Object
        End Class
    End Class

End Namespace
