Namespace InovarServices.EnumsIgefe

    ''' <summary>A code of an IGeFE code list with its description.</summary>
    Public Class EnumBase
        Public Property Id As String = ""
        Public Property Descricao As String = ""

        Friend Shared Function Ler(sqlText As String, ParamArray nv() As Object) As List(Of EnumBase)
            Return Db.Q(sqlText, nv).Rows.Cast(Of DataRow)().Select(Function(r) New EnumBase With {.Id = Db.Str(r, "codigo"), .Descricao = Db.Str(r, "descricao")}).ToList()
        End Function
    End Class

    ''' <summary>The frameworks (enquadramentos) a guardian can have (table tipoenquadramento).</summary>
    Public NotInheritable Class Enquadramento
        Private Sub New()
        End Sub

        ''' <summary>Every framework code with its description, in code order.</summary>
        Public Shared Function Lista() As List(Of EnumBase)
            Return EnumBase.Ler("SELECT codigo, coalesce(descricao, '') AS descricao FROM dbo.tipoenquadramento ORDER BY codigo")
        End Function
    End Class

    ''' <summary>The consents a guardian can give (table tipoconsentimento).</summary>
    Public NotInheritable Class Consentimento
        Private Sub New()
        End Sub

        ''' <summary>The consent codes given with their descriptions, in code order; every consent when no code is given.</summary>
        Public Shared Function Lista(codigos As List(Of String)) As List(Of EnumBase)
            Dim c = If(codigos, New List(Of String)).ToArray()
            Return EnumBase.Ler("SELECT codigo, coalesce(descricao, '') AS descricao FROM dbo.tipoconsentimento WHERE cardinality(@c::varchar[]) = 0 OR codigo = ANY(@c) ORDER BY codigo", "c", c)
        End Function
    End Class

End Namespace
