Imports InovarMais.Core.Shared
Imports MembershipRolesProfiles.RGPD

Namespace InovarServices

    ''' <summary>A student and enrolment, with the enrolment's guardian and whether the guardian is the student.</summary>
    Partial Public Class IdsAlunoMatricula
        Public Property FkEncEdu As Integer
        Public Property EEProprio As Boolean
        Public Property Aplicacao As AppItem

        Public Sub New(idAluno As Integer)
            ' Enrolment 0 means no enrolment. GetEntidadesAlunos then never looks up a guardian
            ' for the pair.
            Me.New(idAluno, 0)
        End Sub

        ''' <summary>
        ''' fkEncEdu = 0 lets GetEntidadesAlunos read the guardian from
        ''' matricula.fk_encarregadoeducacao.
        ''' </summary>
        Public Sub New(idAluno As Integer, idMatricula As Integer, fkEncEdu As Integer, eeProprio As Boolean)
            Me.New(idAluno, idMatricula)
            Me.FkEncEdu = fkEncEdu
            Me.EEProprio = eeProprio
        End Sub

        Public Sub New(idAluno As Integer, idMatricula As Integer, fkEncEdu As Integer, eeProprio As Boolean, aplicacao As AppItem)
            Me.New(idAluno, idMatricula, fkEncEdu, eeProprio)
            Me.Aplicacao = aplicacao
        End Sub
    End Class

    Partial Public NotInheritable Class RGPD_Helper

        ''' <summary>
        ''' The data subjects of the pairs (student, enrolment): the students (with the enrolment in
        ''' their identification when comMatricula), their father and mother (from identaluno), the
        ''' guardian of each enrolment (matricula.fk_encarregadoeducacao when the pair does not name it)
        ''' that is not the student, and, when comEEAluno, the guardian that is the student.
        ''' </summary>
        Public Shared Function GetEntidadesAlunos(ids As List(Of IdsAlunoMatricula), comAluno As Boolean, comMatricula As Boolean,
                                                  comPai As Boolean, comMae As Boolean, comEncEdu As Boolean, comEEAluno As Boolean) As List(Of RGPD_LOG_Entidade)
            Dim res As New List(Of RGPD_LOG_Entidade)
            ' A Nothing list and Nothing items are both ignored. With no pairs left, the result is
            ' an empty list and no query runs.
            Dim pares = If(ids, New List(Of IdsAlunoMatricula)).Where(Function(p) p IsNot Nothing).ToList()
            If pares.Count = 0 Then Return res

            If comAluno Then
                ' One entity per pair, duplicates included. Without comMatricula the enrolment
                ' passed is 0.
                res.AddRange(pares.Select(Function(p) GetEntidadeFromAlunoMatricula(p.IdAluno, If(comMatricula, p.IdMatricula, 0))))
            End If

            If comPai OrElse comMae Then
                ' One query covers all distinct students. Father and mother entities are created
                ' per student row, in name order, and only when the parent's name is not empty.
                Dim dt = Db.Q(SelectAluno & "WHERE pk_identaluno = ANY(@ids) ORDER BY nome", "ids", Db.Arr(pares.Select(Function(p) p.IdAluno).Distinct()))
                For Each r As DataRow In dt.Rows
                    If comPai AndAlso Db.Str(r, "pai") <> "" Then
                        res.Add(New RGPD_LOG_Entidade(Db.Str(r, "pai"), NumeroOuVazio(r, "nfiscalpai"), "", Db.Str(r, "email_pai"), Db.Str(r, "telemovel_pai"),
                                                      Db.Str(r, "moradapai"), Db.I(r, "pk_identaluno"), "", "", RGPD_TipoEntidade.Pai))
                    End If
                    If comMae AndAlso Db.Str(r, "mae") <> "" Then
                        res.Add(New RGPD_LOG_Entidade(Db.Str(r, "mae"), NumeroOuVazio(r, "nfiscalmae"), "", Db.Str(r, "email_mae"), Db.Str(r, "telemovel_mae"),
                                                      Db.Str(r, "moradamae"), Db.I(r, "pk_identaluno"), "", "", RGPD_TipoEntidade.Mae))
                    End If
                Next
            End If

            If comEncEdu OrElse comEEAluno Then
                ' Only pairs with an enrolment but no guardian need a database lookup, and they
                ' are resolved together in a single query.
                Dim semEE = pares.Where(Function(p) p.FkEncEdu = 0 AndAlso p.IdMatricula <> 0).Select(Function(p) p.IdMatricula).Distinct().ToList()
                Dim eeDaMatricula As New Dictionary(Of Integer, Integer)
                If semEE.Count > 0 Then
                    For Each r As DataRow In Db.Q("SELECT pk_matricula, fk_encarregadoeducacao FROM matricula WHERE pk_matricula = ANY(@ids)", "ids", Db.Arr(semEE)).Rows
                        eeDaMatricula(Db.I(r, "pk_matricula")) = Db.I(r, "fk_encarregadoeducacao")
                    Next
                End If
                ' EEProprio chooses which flag governs the pair: comEEAluno when the guardian is
                ' the student, comEncEdu otherwise. The pair's own guardian wins over the
                ' enrolment's. Missing enrolments or guardians give 0, which is dropped. For
                ' example, pairs (student 3, enrolment 12, guardian 0) and (student 4, enrolment
                ' 13, guardian 40), where enrolment 12 has guardian 40, give the single key 40.
                Dim fks = pares.Where(Function(p) If(p.EEProprio, comEEAluno, comEncEdu)) _
                               .Select(Function(p) If(p.FkEncEdu <> 0, p.FkEncEdu, If(eeDaMatricula.ContainsKey(p.IdMatricula), eeDaMatricula(p.IdMatricula), 0))) _
                               .Where(Function(fk) fk <> 0).Distinct().ToList()
                If fks.Count > 0 Then res.AddRange(GetEntidadesFromEncEdus(fks))
            End If

            ' Nothing entries coming from the entity helpers are removed before returning.
            Return res.Where(Function(e) e IsNot Nothing).ToList()
        End Function

        ''' <summary>
        ''' Saves one log of the data subjects of the pairs given (see GetEntidadesAlunos), with the
        ''' fields read of each kind of record as its details ("kind: field, field").
        ''' </summary>
        Public Shared Sub SaveRGPDLogAlunosMatriculas(ids As List(Of IdsAlunoMatricula), comAluno As Boolean, comMatricula As Boolean,
                                                      comPai As Boolean, comMae As Boolean, comEncEdu As Boolean, comEEAluno As Boolean,
                                                      ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade,
                                                      campos As Dictionary(Of TipoEntidadeRGPD, List(Of String)))
            ' With no pairs, nothing is saved at all, not even a log without data subjects.
            If ids Is Nothing OrElse ids.Count = 0 Then Return
            ' The data subjects are gathered with the same flags, so they follow the rules of
            ' GetEntidadesAlunos.
            Dim titulares = GetEntidadesAlunos(ids, comAluno, comMatricula, comPai, comMae, comEncEdu, comEEAluno)
            ' Kinds with a Nothing or empty field list are omitted. Each remaining kind becomes
            ' one line made of the key's ToString, ": ", and its fields joined by ", ". For
            ' example, a key K with fields nome and morada gives "K: nome, morada".
            Dim detalhes = If(campos, New Dictionary(Of TipoEntidadeRGPD, List(Of String))) _
                           .Where(Function(kv) kv.Value IsNot Nothing AndAlso kv.Value.Count > 0) _
                           .Select(Function(kv) kv.Key.ToString() & ": " & String.Join(", ", kv.Value)).ToList()
            ' All data subjects and details go into one log entry for this access.
            SaveRGPDLog(BuildLog(ip, modulo, vista, entUtilizador, titulares, detalhes))
        End Sub

    End Class

End Namespace
