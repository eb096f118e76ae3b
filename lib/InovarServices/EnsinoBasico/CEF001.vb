Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressaoCEFService

        ''' <summary>
        ''' The formula fields of the CEF term (CEF001) of an enrolment: those of the diploma (the
        ''' subjects with their grades, the components' averages, ECT and PAF), the final
        ''' classification of the course from those averages, and the course, class and school year
        ''' of the enrolment.
        ''' </summary>
        Public Function ImprimeMapaCEF001(pkMatricula As Integer) As Dictionary(Of String, String)
            Dim res = Formulas(pkMatricula, True)
            Dim dt = Db.Q("SELECT coalesce(c.nome, '') AS curso, coalesce(t.designacao, '') AS turma, coalesce(t.anolectivo, 0) AS ano FROM matricula m " &
                          "JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE m.pk_matricula = @m", "m", pkMatricula)
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                res("Curso") = Db.Str(r, "curso")
                res("Turma") = Db.Str(r, "turma")
                Dim ano = Db.I(r, "ano")
                res("AnoLectivo") = If(ano = 0, "", ano & "/" & (ano + 1))
            End If
            If res.ContainsKey("MediaSociocultural") Then
                Dim u As New UtilService
                Dim pratica = u.DaMediaComponentePraticaCEF(Inteiro(res, "ECT"), Inteiro(res, "PAF"))
                res("ClassificacaoFinal") = u.DaClassificacaoFinalCursoCEF(Inteiro(res, "MediaSociocultural"), Inteiro(res, "MediaCientifica"), Inteiro(res, "MediaTecnologica"), pratica).ToString()
            End If
            Return res
        End Function

        Private Shared Function Inteiro(res As Dictionary(Of String, String), chave As String) As Integer
            Dim v As Double
            If res.ContainsKey(chave) Then Double.TryParse(res(chave).Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v)
            Return CInt(Math.Round(v, MidpointRounding.AwayFromZero))
        End Function

    End Class

End Namespace
