Namespace InovarServices

    ''' <summary>The marks of the work-context training (ECT) and of the final aptitude test (PAF) of the CEF students.</summary>
    Partial Public Class ECTService

        ''' <summary>The PAF and ECT marks of a student's qualification (habilitacoes3ciclocef).</summary>
        Partial Public Class Habilitacao
            ''' <summary>The PAF mark; Nothing when none.</summary>
            Public Property Paf As Double?
            ''' <summary>The ECT mark; Nothing when none.</summary>
            Public Property Ect As Double?
        End Class

        ''' <summary>The PAF and ECT marks of the enrolment's student (his latest qualification record); empty when he has none.</summary>
        Public Shared Function GetHabilitacao(pkMatricula As Integer) As Habilitacao
            Dim h As New Habilitacao
            Dim dt = Db.Q("SELECT h.paf, h.ect FROM habilitacoes3ciclocef h JOIN matricula m ON m.fk_aluno = h.fk_aluno WHERE m.pk_matricula = @m " &
                          "ORDER BY h.pk_habilitacoes3ciclocef DESC LIMIT 1", "m", pkMatricula)
            If dt.Rows.Count = 0 Then Return h
            Dim r = dt.Rows(0)
            If Not IsDBNull(r("paf")) Then h.Paf = Convert.ToDouble(r("paf"))
            If Not IsDBNull(r("ect")) Then h.Ect = Convert.ToDouble(r("ect"))
            Return h
        End Function

    End Class

End Namespace
