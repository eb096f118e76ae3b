' Layout family Relatorios.Alunos.EB008CJSyvadex: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB008CJSyvadex

    ''' <summary>
    ''' Besides the shared SetConstrutor, this variant takes two extra lists for its contact and
    ''' sibling tables, typed by the nested ContactoUrgente and Irmao classes.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report
        Implements Global.Relatorios.Alunos.IRelatoriosEB008

        Public Sub New()
            Name = "EB008CJSyvadex"
            DocumentName = "EB008CJSyvadex"
        End Sub

        ''' <summary>
        ''' Hands the list to Conteudo.Recebe under the key "valor1", as given, with no null check
        ''' in this method.
        ''' </summary>
        Public Sub PreencheTabelaContactos(valor1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio.ContactoUrgente))
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub PreencheTabelaIrmaos(valor1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio.Irmao))
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub SetConstrutor(construtor As Global.Relatorios.Alunos.EB008.Construtor) Implements Global.Relatorios.Alunos.IRelatoriosEB008.SetConstrutor
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        Public Class ContactoUrgente

            Public Property Contacto As Object
            Public Property Nome As Object
            Public Property Parentesco As Object
        End Class

        ''' <summary>
        ''' Nome is Object but NumeroProcesso is a String, unlike the Integer NumProcesso in
        ''' EB008.Construtor.
        ''' </summary>
        Public Class Irmao

            Public Property Nome As Object
            Public Property NumeroProcesso As String
        End Class
    End Class

End Namespace
