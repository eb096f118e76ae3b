' Layout Relatorios.Alunos.EB177_ComPresidenteSecretarioAgrupamento: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Defines a Telerik report named after its class, built the same way as the other EB177
    ''' layouts. The optional argument goes to Conteudo.Recebe under "valor1" after the
    ''' parameterless constructor has fixed Name and DocumentName. AddSource sends the Formula rows
    ''' to Conteudo.AcrescentaDados under "lista". Each row carries both Presidente and Secretario.
    ''' </summary>
    Public Class EB177_ComPresidenteSecretarioAgrupamento
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB177_ComPresidenteSecretarioAgrupamento"
            DocumentName = "EB177_ComPresidenteSecretarioAgrupamento"
        End Sub

        Public Sub New(valor1 As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(lista As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB177_ComPresidenteSecretarioAgrupamento.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        Public Class Construtor

            Public Property IDRelatorio As String
        End Class

        Public Class Formula

            Public Property Ano As String
            Public Property Dia As Date
            Public Property Escola As String
            Public Property Hora As String
            Public Property Presidente As String
            Public Property Sala As String
            ''' <summary>
            ''' Secretario together with Presidente are the two fields this row has beyond the base
            ''' EB177 set.
            ''' </summary>
            Public Property Secretario As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
