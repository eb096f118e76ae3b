Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A pupil's secondary-education qualification (table habilitacoessecundario).</summary>
    Partial Public Class DTOHabilitacoesSecundario
        Public Property PK_HabilitacoesSecundario As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Curriculo As Integer
        Public Property Nome_Curriculo As String = ""
        Public Property CodigoInternoCurso As String = ""
        ''' <summary>Final average with Physical Education, without it, and the averages for access to higher education.</summary>
        Public Property Nota_MediaComEF As Double
        Public Property NotaMediaSemEF As Double
        Public Property NotaMediaAcessoComEF As Double
        Public Property NotaMediaAcessoSemEF As Double
        ''' <summary>The grade of the aptitude test or project (PAT/PAA) and its name and date.</summary>
        Public Property PAT As String = ""
        Public Property Projecto As String = ""
        Public Property DataPAT As Date = New Date(1900, 1, 1)
        ''' <summary>The school year of the 12th grade (year it starts) and its text.</summary>
        Public Property AnoLectivo12_Ano As String = ""
        Public Property AnoLectivo12Ano_Texto As String = ""
        Public Property Transita12Ano As Boolean
        ''' <summary>The diploma: date (1900-01-01 when none), book and sheet, document code and number, youth pass, link.</summary>
        Public Property Data_Diploma As Date = New Date(1900, 1, 1)
        Public Property Livro As String = ""
        Public Property Folha As String = ""
        Public Property CodigoDocumentoDiploma As String = ""
        Public Property NumeroDocumentoDiploma As String = ""
        Public Property PasseJovemDiploma As String = ""
        Public Property LinkDiploma As String = ""
        Public Property CertificadoDiplomaDL54 As Boolean
        ''' <summary>The course follows the profile of the leaver (PAFC) rules.</summary>
        Public Property PAFC As Boolean

        ''' <summary>An empty qualification (no course, no grades).</summary>
        Public Shared Function GetEmpty() As DTOHabilitacoesSecundario
            Return New DTOHabilitacoesSecundario
        End Function

        ''' <summary>The qualification of the pupil in a curriculum (the latest active one); Nothing when none.</summary>
        Friend Shared Function Ler(idAluno As Integer, fkCurriculo As Integer) As DTOHabilitacoesSecundario
            Dim dt = Db.Q("SELECT h.*, coalesce(a.anolectivo, h.anolectivoconclusao::text, '') AS anotexto FROM habilitacoessecundario h " &
                          "LEFT JOIN anolectivo a ON a.ano = h.anolectivoconclusao WHERE h.fk_aluno = @a AND (@c = 0 OR h.fk_curriculo = @c) AND coalesce(h.activo, true) " &
                          "ORDER BY h.pk_habilitacoessecundario DESC LIMIT 1", "a", idAluno, "c", fkCurriculo)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Dim n = Function(c As String) As Double
                        Return If(r.Table.Columns.Contains(c) AndAlso Not IsDBNull(r(c)), CDbl(r(c)), 0)
                    End Function
            Dim d = Function(c As String) As Date
                        Return If(r.Table.Columns.Contains(c) AndAlso Not IsDBNull(r(c)), CDate(r(c)), New Date(1900, 1, 1))
                    End Function
            Return New DTOHabilitacoesSecundario With {
                .PK_HabilitacoesSecundario = Db.I(r, "pk_habilitacoessecundario"), .FK_Aluno = idAluno, .FK_Curriculo = Db.I(r, "fk_curriculo"),
                .Nome_Curriculo = Db.Str(r, "nomecurriculo"), .CodigoInternoCurso = Db.Str(r, "codigointernocurso"),
                .Nota_MediaComEF = n("media"), .NotaMediaSemEF = n("mediasemef"), .NotaMediaAcessoComEF = n("mediadeacessocomef"), .NotaMediaAcessoSemEF = n("mediadeacessosemef"),
                .PAT = If(r.Table.Columns.Contains("pat") AndAlso Not IsDBNull(r("pat")), CDbl(r("pat")).ToString(Globalization.CultureInfo.InvariantCulture), ""),
                .Projecto = Db.Str(r, "projecto"), .DataPAT = d("datapat"),
                .AnoLectivo12_Ano = If(Db.I(r, "anolectivoconclusao") = 0, "", Db.I(r, "anolectivoconclusao").ToString()), .AnoLectivo12Ano_Texto = Db.Str(r, "anotexto"),
                .Transita12Ano = Db.B(r, "transita12ano"), .Data_Diploma = d("datadiploma"), .Livro = Db.Str(r, "livro"), .Folha = Db.Str(r, "folha"),
                .CodigoDocumentoDiploma = Db.Str(r, "codigodocumentodiploma"), .NumeroDocumentoDiploma = Db.Str(r, "numerodocumentodiploma"),
                .PasseJovemDiploma = Db.Str(r, "passejovemdiploma"), .LinkDiploma = Db.Str(r, "linkdiploma"), .CertificadoDiplomaDL54 = Db.B(r, "certificadodiplomadl54"),
                .PAFC = Db.B(r, "pafc")}
        End Function
    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class AlunoService

        ''' <summary>The pupil's secondary-education qualification in a curriculum (any when 0); Nothing when none.</summary>
        Public Function DaHabilitacoesSecundario(idAluno As Integer, fkCurriculo As Integer) As DTOHabilitacoesSecundario
            Return DTOHabilitacoesSecundario.Ler(idAluno, fkCurriculo)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class AlunoService

        ''' <summary>The pupil's secondary-education qualification in a curriculum (any when 0); Nothing when none.</summary>
        Public Function DaHabilitacoesSecundario(idAluno As Integer, fkCurriculo As Integer) As DTOHabilitacoesSecundario
            Return DTOHabilitacoesSecundario.Ler(idAluno, fkCurriculo)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    ''' <summary>
    ''' The kinds of secondary course by internal code (table cursosecundariotipo: artistic,
    ''' scientific-humanistic, under Decree-Law 55/2018).
    ''' </summary>
    Public NotInheritable Class CodigosCursoSecundario

        Private Shared Function Tem(codigoInterno As Integer, coluna As String) As Boolean
            Return Db.Int("SELECT count(*) FROM cursosecundariotipo WHERE codigointerno = @c AND " & coluna, "c", codigoInterno) > 0
        End Function

        Public Shared Function IsArtistico(codigoInterno As Integer) As Boolean
            Return Tem(codigoInterno, "artistico")
        End Function

        Public Shared Function IsCientificoHumanistico(codigoInterno As Integer) As Boolean
            Return Tem(codigoInterno, "cientificohumanistico")
        End Function

        Public Shared Function IsDecretoLei55(codigoInterno As Integer) As Boolean
            Return Tem(codigoInterno, "decretolei55")
        End Function

    End Class

    ''' <summary>The secondary-education service of the reports.</summary>
    Partial Public Class SecundarioService
    End Class

    ''' <summary>The curricula of secondary education.</summary>
    Partial Public Class CurriculosService

        ''' <summary>The course of the class of an enrolment (an empty record when none).</summary>
        Public Function DaCursoDaMatricula(pkMatricula As Integer) As InovarDal.DALENSINOBASICO.Curso
            Return New InovarDal.DALENSINOBASICO.Curso(Db.Int("SELECT coalesce(t.fk_curso, 0) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.pk_matricula = @m", "m", pkMatricula))
        End Function

        ''' <summary>The qualitative grades of a school and level (active only unless todas), by order.</summary>
        Public Function DaListaNotasQualitativasAvaliacao(idEscola As Integer, idNivelEnsino As Integer, todas As Boolean) As List(Of DTOTipoAvaliacao)
            Return Db.Q("SELECT pk_tipoavaliacao, coalesce(valor, '') AS valor, coalesce(descricao, '') AS descricao, coalesce(activo, true) AS activo, coalesce(ordem, 0) AS ordem, " &
                        "coalesce(positiva, false) AS positiva FROM tipoavaliacao WHERE (fk_escola = @e OR fk_escola IS NULL) AND (fk_nivelensino = @n OR fk_nivelensino IS NULL) " &
                        "AND (@todas OR coalesce(activo, true)) ORDER BY ordem, valor", "e", idEscola, "n", idNivelEnsino, "todas", todas) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOTipoAvaliacao With {.PK_TipoAvaliacao = Db.I(r, "pk_tipoavaliacao"), .Valor = Db.Str(r, "valor"),
                    .Descricao = Db.Str(r, "descricao"), .Activo = Db.B(r, "activo"), .Ordem = Db.I(r, "ordem"), .NotaPositiva = Db.B(r, "positiva")}).ToList()
        End Function

    End Class

    ''' <summary>A grade of the qualitative scale, and whether it counts as positive.</summary>
    Partial Public Class DTONotaQualitativa
        Inherits DTOTipoAvaliacao
    End Class

End Namespace

Namespace InovarServices

    ''' <summary>The schools of Macau (Portuguese school of Macau) and their courses.</summary>
    Partial Public Class MacauService

        ''' <summary>The internal codes of the courses evaluated on a qualitative scale (table cursosecundariotipo).</summary>
        Public Shared Function GetCodigosInternosAvaliacaoQualitativa() As List(Of Integer)
            Return Db.Ints("SELECT codigointerno FROM cursosecundariotipo WHERE avaliacaoqualitativa ORDER BY codigointerno")
        End Function

    End Class

End Namespace

Namespace InovarServices

    Partial Public Class MacauService

        ''' <summary>Whether the school is the Portuguese School of Macau (it has a row in escolamacau).</summary>
        Public Shared Function IsMacau() As Boolean
            Return Db.Int("SELECT count(*) FROM escolamacau") > 0
        End Function

        ''' <summary>The ordinance printed on the certificates and diplomas of the school of Macau.</summary>
        Public Shared ReadOnly Property Portaria_CertificadoDiploma As String
            Get
                Dim o = Db.S("SELECT coalesce(portariacertificadodiploma, '') FROM escolamacau ORDER BY fk_escola LIMIT 1")
                Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
            End Get
        End Property

    End Class

    Partial Public Class CursoArtisticoHelper

        ''' <summary>Whether an artistic secondary course (by internal code) is taught in the integrated regime.</summary>
        Public Shared Function isArtisticoSecundarioIntegrado(codigoInterno As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM cursoareaeducacaoformacaoartistico WHERE trim(codigointerno) = @c AND coalesce(integrado, false)", "c", codigoInterno.ToString()) > 0
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class AlunoService

        ''' <summary>The simple identification (name, process number, latest enrolment) of each pupil given that exists.</summary>
        Public Function GetIdentificacoesSimples(idsAlunos As List(Of Integer)) As List(Of DTOAlunoIdentSimples)
            Return If(idsAlunos, New List(Of Integer)).Distinct().Select(Function(id) GetIdentificacaoSimples(id)).Where(Function(x) x IsNot Nothing AndAlso (x.Nome <> "" OrElse x.Processo <> 0)).ToList()
        End Function

    End Class

End Namespace
