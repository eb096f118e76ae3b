' Layout family Relatorios.Alunos.EB130: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB130

    ''' <summary>
    ''' Every member is a String, so a NIF, CodigoPostal or Telefone keeps its leading zeros and its
    ''' layout exactly as the caller gives them.
    ''' </summary>
    Public Class Formula

        Public Property DesignacaoSocial As String
        Public Property NIF As String
        Public Property Morada As String
        Public Property CodigoPostal As String
        Public Property Localidade As String
        Public Property Telefone As String
        Public Property Email As String
        Public Property Representante As String
        Public Property CargoRepresentante As String
        Public Property AreaActividade As String
        Public Property Monitores As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB130"
            DocumentName = "EB130"
        End Sub

        ''' <summary>
        ''' Sole data input, passing the Formula to Recebe under "formula"; the report has no
        ''' constructor that takes values.
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB130.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
