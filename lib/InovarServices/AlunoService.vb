Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>The 3rd-cycle qualification of a pupil (table habilitacoes3ciclo).</summary>
    Partial Public Class DTOHabilitacoes3Ciclo
        Public Property PK_Habilitacao3Ciclo As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Curriculo As Integer
        ''' <summary>The school year of the 9th grade ("2023").</summary>
        Public Property AnoLectivo9_Ano As String = ""
        ''' <summary>The date of the diploma, dd-MM-yyyy ("" when none).</summary>
        Public Property Data_Diploma As String = ""
        Public Property Livro As Integer
        Public Property Folha As Integer
        Public Property Nota_Media As Double
        Public Property LinkDiploma As String = ""
        Public Property LinkCertificado As String = ""
        Public Property CodigoDocumentoDiploma As String = ""
        Public Property NumeroDocumentoDiploma As String = ""
        Public Property CodigoDocumentoCertificado As String = ""
        Public Property NumeroDocumentoCertificado As String = ""
        Public Property PasseJovemDiploma As Boolean
        Public Property PasseJovemCertificado As Boolean
        Public Property CertificadoDiplomaDL54 As Boolean
        Public Property AreasExperienciasDesenvolvidasPIT As String = ""
    End Class

    ''' <summary>The enrolment with which a pupil ends (or ended) the 3rd cycle.</summary>
    Partial Public Class DTOMatricula3Ciclo
        Public Property IdAluno As Integer
        Public Property IdMatricula As Integer
        Public Property IdEscola As Integer
        Public Property IdSituacaoDaMatricula As Integer
        ''' <summary>True when the enrolment concluded the cycle.</summary>
        Public Property Conclui As Boolean
    End Class


End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class AlunoService

        ''' <summary>The identification record of a pupil.</summary>
        Public Function DaDadosAlunoPeloPK(pkAluno As Integer) As InovarDal.DALIDENT.IdentAluno
            Return New InovarDal.DALIDENT.IdentAluno(pkAluno)
        End Function

        ''' <summary>The 3rd-cycle qualification of a pupil (the latest); an empty one when he has none.</summary>
        Public Function DaHabilitacoesAluno3Ciclo(pkAluno As Integer) As DTOHabilitacoes3Ciclo
            Dim h As New DTOHabilitacoes3Ciclo With {.FK_Aluno = pkAluno}
            Dim dt = Db.Q("SELECT * FROM habilitacoes3ciclo WHERE fk_aluno = @a ORDER BY pk_habilitacoes3ciclo DESC LIMIT 1", "a", pkAluno)
            If dt.Rows.Count = 0 Then Return h
            Dim r = dt.Rows(0)
            h.PK_Habilitacao3Ciclo = Db.I(r, "pk_habilitacoes3ciclo")
            h.FK_Curriculo = Db.I(r, "fk_curriculo")
            h.AnoLectivo9_Ano = If(Db.I(r, "anolectivo9ano") = 0, "", Db.I(r, "anolectivo9ano").ToString())
            h.Data_Diploma = If(Db.DN(r, "datadiploma").HasValue, Db.DN(r, "datadiploma").Value.ToString("dd-MM-yyyy"), "")
            h.Livro = Db.I(r, "livro")
            h.Folha = Db.I(r, "folha")
            h.Nota_Media = If(IsDBNull(r("notamedia")), 0, CDbl(r("notamedia")))
            h.LinkDiploma = Db.Str(r, "linkdiploma")
            h.LinkCertificado = Db.Str(r, "linkcertificado")
            h.CodigoDocumentoDiploma = Db.Str(r, "codigodocumentodiploma")
            h.NumeroDocumentoDiploma = Db.Str(r, "numerodocumentodiploma")
            h.CodigoDocumentoCertificado = Db.Str(r, "codigodocumentocertificado")
            h.NumeroDocumentoCertificado = Db.Str(r, "numerodocumentocertificado")
            h.PasseJovemDiploma = Db.B(r, "passejovemdiploma")
            h.PasseJovemCertificado = Db.B(r, "passejovemcertificado")
            h.CertificadoDiplomaDL54 = Db.B(r, "certificadodiplomadl54")
            h.AreasExperienciasDesenvolvidasPIT = Db.Str(r, "areasexperienciasdesenvolvidaspit")
            Return h
        End Function

        ''' <summary>
        ''' The latest 9th-grade enrolment of each pupil given (key: the pupil), with whether it
        ''' concluded the cycle (situation Concluída or a pass recorded).
        ''' </summary>
        Public Function GetMatriculas3Ciclo(idsAlunos As List(Of Integer)) As Dictionary(Of Integer, DTOMatricula3Ciclo)
            Return Db.Q("SELECT DISTINCT ON (m.fk_aluno) m.fk_aluno, m.pk_matricula, coalesce(t.fk_escola, 0) AS fk_escola, coalesce(m.fk_situacaodamatricula, 0) AS situacao, " &
                        "(coalesce(m.fk_situacaodamatricula, 0) = 4 OR coalesce(m.transitaextenso, '') ILIKE 'conclu%' OR coalesce(m.transitaextenso, '') ILIKE 'aprovad%' " &
                        "OR coalesce(m.transitaextenso, '') ILIKE 'transit%') AS conclui " &
                        "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                        "WHERE m.fk_aluno = ANY(@a) AND (coalesce(m.fk_anonaturma, t.fk_ano) = 13 OR n.designacao ILIKE '9%') ORDER BY m.fk_aluno, t.anolectivo DESC, m.pk_matricula DESC",
                        "a", Db.Arr(idsAlunos)).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "fk_aluno"), Function(r) New DTOMatricula3Ciclo With {
                            .IdAluno = Db.I(r, "fk_aluno"),
                            .IdMatricula = Db.I(r, "pk_matricula"),
                            .IdEscola = Db.I(r, "fk_escola"),
                            .IdSituacaoDaMatricula = Db.I(r, "situacao"),
                            .Conclui = Db.B(r, "conclui")})
        End Function

        ''' <summary>True when every pupil given has a 9th-grade enrolment that concluded the cycle.</summary>
        Public Function TodosConcluiram3Ciclo(idsAlunos As List(Of Integer), matriculas As Dictionary(Of Integer, DTOMatricula3Ciclo)) As Boolean
            If idsAlunos Is Nothing OrElse matriculas Is Nothing Then Return False
            Return idsAlunos.All(Function(a) matriculas.ContainsKey(a) AndAlso matriculas(a).Conclui)
        End Function

        ''' <summary>A pupil's name (Item1; "" when none) and date of birth (Item2; Nothing when unknown).</summary>
        Public Function DaNomeEDataNascimentoAluno(pkAluno As Integer) As Tuple(Of String, Date?)
            Dim dt = Db.Q("SELECT coalesce(nome, '') AS nome, nascimento FROM identaluno WHERE pk_identaluno = @a", "a", pkAluno)
            If dt.Rows.Count = 0 Then Return Tuple.Create(Of String, Date?)("", Nothing)
            Return Tuple.Create(Db.Str(dt.Rows(0), "nome"), Db.DN(dt.Rows(0), "nascimento"))
        End Function

        ''' <summary>The pupils whose process number is between the two given, by process number.</summary>
        Public Function DaListaPKAlunosPorIntervaloProcessos(numeroInicial As Integer, numeroFinal As Integer) As List(Of Integer)
            Return Db.Ints("SELECT pk_identaluno FROM identaluno WHERE numeroprocesso BETWEEN @i AND @f ORDER BY numeroprocesso", "i", Math.Min(numeroInicial, numeroFinal), "f", Math.Max(numeroInicial, numeroFinal))
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class AlunoService

        ''' <summary>The identification record of a pupil.</summary>
        Public Function LerIdentificacao(pkAluno As Integer) As InovarDal.DALIDENT.IdentAluno
            Return New InovarDal.DALIDENT.IdentAluno(pkAluno)
        End Function

        ''' <summary>A pupil's name; "" when there is none.</summary>
        Public Shared Function GetNomeAluno(pkAluno As Integer) As String
            Dim o = Db.S("SELECT nome FROM identaluno WHERE pk_identaluno = @a", "a", pkAluno)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        ''' <summary>A pupil's latest photograph (imagem.foto); Nothing when he has none.</summary>
        Public Function DaFoto(pkAluno As Integer) As Byte()
            Dim dt = Db.Q("SELECT foto FROM imagem WHERE fk_aluno = @a AND foto IS NOT NULL ORDER BY pk_imagem DESC LIMIT 1", "a", pkAluno)
            If dt.Rows.Count = 0 Then Return Nothing
            Return Db.Bytes(dt.Rows(0), "foto")
        End Function

    End Class

End Namespace
