Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A clause of the school's regulation of the CEF and CET courses (table regulamentocefect).</summary>
    Partial Public Class DTORegulamentoCEFECT
        Public Property PK_RegulamentoCEFECT As Integer
        Public Property Clausula As String = ""
        Public Property Titulo As String = ""
        Public Property Descricao As String = ""
        Public Property Ordem As Integer
    End Class

    ''' <summary>A CEF enrolment of a pupil with the date he concluded it ("" when he did not).</summary>
    Partial Public Class DTOMatriculaCEFConclusao
        Public Property PK_Matricula As Integer
        Public Property DataConclusao As String = ""
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImagensService

        ''' <summary>The logos of the reports of a school (same as DaLogotiposRelatoriosByte).</summary>
        Public Function DaLogotiposRelatorios(idEscola As Integer) As DTOLogotiposRelatoriosByte
            Return DaLogotiposRelatoriosByte(idEscola)
        End Function

    End Class

    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>The pupil's enrolments in CEF classes (level CEF), with the date each concluded (the situation's date when Concluída), latest first.</summary>
        Public Function DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno As Integer) As List(Of DTODadosMatriculaAlunoCEFParaImpressao)
            Return Db.Q("SELECT m.pk_matricula, CASE WHEN coalesce(m.fk_situacaodamatricula, 0) = 4 OR coalesce(m.transitaextenso, '') ILIKE 'conclu%' " &
                        "THEN coalesce(to_char(coalesce(m.datasituacaodamatricula, m.datasituacao), 'DD-MM-YYYY'), '') ELSE '' END AS dataconclusao " &
                        "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                        "LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE m.fk_aluno = @a AND coalesce(c.fk_nivelensino, t.fk_nivelensino, n.fk_nivelensino) = @n " &
                        "ORDER BY t.anolectivo DESC, m.pk_matricula DESC", "a", pkAluno, "n", CInt(NivelEnsino.CEF)) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTODadosMatriculaAlunoCEFParaImpressao With {.PK_Matricula = Db.I(r, "pk_matricula"), .DataConclusao = Db.Str(r, "dataconclusao")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class EscolaService

        ''' <summary>The clauses of the school's CEF/CET regulation, in order.</summary>
        Public Function DaListaRegulamentosCEFECT(idEscola As Integer) As List(Of DTORegulamentoCEFECT)
            Return Db.Q("SELECT pk_regulamentocefect, coalesce(clausula, '') AS clausula, coalesce(titulo, '') AS titulo, coalesce(descricao, '') AS descricao, coalesce(ordem, 0) AS ordem " &
                        "FROM regulamentocefect WHERE fk_escola = @e OR fk_escola IS NULL ORDER BY ordem, pk_regulamentocefect", "e", idEscola) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTORegulamentoCEFECT With {.PK_RegulamentoCEFECT = Db.I(r, "pk_regulamentocefect"), .Clausula = Db.Str(r, "clausula"),
                                                                                         .Titulo = Db.Str(r, "titulo"), .Descricao = Db.Str(r, "descricao"), .Ordem = Db.I(r, "ordem")}).ToList()
        End Function

    End Class

End Namespace
