' Layout family Relatorios.Alunos.EB112b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB112b

    ''' <summary>
    ''' The entity members and TipoIdent are Object, whereas EB112's Formula types TipoIdent as
    ''' String, so code shared between the two cannot assume the same type.
    ''' </summary>
    Public Class Formula

        Public Property CargoDireccao As String
        Public Property Clausulas As Object
        Public Property Curso As String
        Public Property EntidadeAcolhimento As Object
        Public Property FuncaoRepresentanteEntidade As Object
        Public Property IDRelatorio As String
        Public Property Morada As String
        Public Property MoradaEntidadeAcolhimento As Object
        Public Property MoradaEscola As String
        Public Property NIdentificacao As String
        Public Property NomeAluno As String
        Public Property NomeCurso As String
        Public Property NomeEscola As String
        Public Property NomePresCE As String
        Public Property RepresentanteEntidade As Object
        Public Property TipoIdent As Object

        ''' <summary>
        ''' Same shape as the Clausula nested in EB112's Formula but a separate type, so an instance
        ''' of one cannot be assigned where the other is expected.
        ''' </summary>
        Public Class Clausula

            Public Property Numero As Integer
            Public Property Clausula As String
            Public Property Texto As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB112b"
            DocumentName = "EB112b"
        End Sub

        ''' <summary>
        ''' Passes f to Recebe under the key "f"; with no valued constructor, this call carries all
        ''' of the report's data.
        ''' </summary>
        Public Sub SetToReport(f As Global.Relatorios.Alunos.EB112b.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub
    End Class

End Namespace
