Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A CEF enrolment of a pupil as the certificates print it: the enrolment, its class and the date he concluded it.</summary>
    Partial Public Class DTODadosMatriculaAlunoCEFParaImpressao
        Inherits DTOMatriculaCEFConclusao
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Vocacional

    ''' <summary>A module (UFCD) of a vocational course evaluated for a student: subject, module, grade and date.</summary>
    Partial Public Class DTOTodosModulosComNota
        Public Property PK_Modulo As Integer
        Public Property Disciplina As String = ""
        Public Property Componente As String = ""
        Public Property NumeroModulo As Integer
        Public Property Codigo As String = ""
        Public Property DescricaoModulo As String = ""
        Public Property Nota As Integer
        Public Property Data As Date?
        Public Property Ordem As Integer
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>The evaluations of the modules of the CEF / vocational courses (avaliacaomodulovocacional).</summary>
    Partial Public Class ServiceCEF

        ''' <summary>The modules evaluated for the enrolment (latest evaluation of each), by subject order and module number.</summary>
        Public Shared Function GetTodosModulosAvaliados(pkMatricula As Integer) As List(Of Vocacional.DTOTodosModulosComNota)
            Return Modulos(pkMatricula, False, False)
        End Function

        ''' <summary>The modules of the technological component evaluated for the enrolment; only the passed ones (grade 10 or more) when apenasCapitalizados.</summary>
        Public Shared Function GetTodosModulosAvaliadosCompTecnologica(pkMatricula As Integer, apenasCapitalizados As Boolean) As List(Of Vocacional.DTOTodosModulosComNota)
            Return Modulos(pkMatricula, True, apenasCapitalizados)
        End Function

        Private Shared Function Modulos(pkMatricula As Integer, soTecnologica As Boolean, apenasCapitalizados As Boolean) As List(Of Vocacional.DTOTodosModulosComNota)
            Dim l As New List(Of Vocacional.DTOTodosModulosComNota)
            For Each r As DataRow In Db.Q("SELECT DISTINCT ON (mo.pk_modulomatrizcurricular) mo.pk_modulomatrizcurricular, coalesce(d.nomeextenso, d.nome, '') AS disciplina, coalesce(mc.componente, '') AS componente, " &
                                          "coalesce(mo.numero, 0) AS numero, coalesce(mo.cod, '') AS cod, coalesce(mo.designacao, '') AS designacao, coalesce(a.nota, '') AS nota, a.data, coalesce(mc.ordem, 0) AS ordem " &
                                          "FROM avaliacaomodulovocacional a JOIN modulomatrizcurricular mo ON mo.pk_modulomatrizcurricular = a.fk_modulomatrizcurricular " &
                                          "LEFT JOIN matrizcurricular mc ON mc.pk_matrizcurricular = mo.fk_matrizcurricular LEFT JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                          "WHERE a.fk_matricula = @m AND coalesce(a.nota, '') <> '' AND (NOT @t OR coalesce(mc.componente, '') ILIKE 'tecnol%') " &
                                          "ORDER BY mo.pk_modulomatrizcurricular, a.data DESC NULLS LAST, a.pk_avaliacaomodulovocacional DESC", "m", pkMatricula, "t", soTecnologica).Rows
                Dim nota As Double
                Double.TryParse(Db.Str(r, "nota").Trim().Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, nota)
                If apenasCapitalizados AndAlso nota < 9.5 Then Continue For
                l.Add(New Vocacional.DTOTodosModulosComNota With {.PK_Modulo = Db.I(r, "pk_modulomatrizcurricular"), .Disciplina = Db.Str(r, "disciplina"), .Componente = Db.Str(r, "componente"),
                      .NumeroModulo = Db.I(r, "numero"), .Codigo = Db.Str(r, "cod"), .DescricaoModulo = Db.Str(r, "designacao"), .Nota = CInt(Math.Round(nota, MidpointRounding.AwayFromZero)),
                      .Data = Db.DN(r, "data"), .Ordem = Db.I(r, "ordem")})
            Next
            Return l.OrderBy(Function(x) x.Ordem).ThenBy(Function(x) x.Disciplina).ThenBy(Function(x) x.NumeroModulo).ToList()
        End Function

    End Class

End Namespace
