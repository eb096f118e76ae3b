Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The records for a pupil's certificate (EB230): his learning and citizenship records.</summary>
    Partial Public Class EB230

        Private ReadOnly _app As AppItem

        Public Sub New(app As AppItem)
            _app = app
        End Sub

        ''' <summary>
        ''' A report with the pupil's learning records and, as a sub-report, his citizenship records,
        ''' of the teaching level of the class given (of every level when incluirCiclosAnteriores;
        ''' the professional school's too when temProfissional); Nothing when he has none.
        ''' </summary>
        Public Function GetReport(idAluno As Integer, anoLetivo As Integer, incluirCiclosAnteriores As Boolean, idTurma As Integer, nomeReduzido As String,
                                  temProfissional As Boolean, nomeEscolaProfissional As String, anoCurricular123 As Boolean) As Telerik.Reporting.Report
            Dim nivel = If(incluirCiclosAnteriores OrElse _app = AppItem.Profissional, 0,
                           Db.Int("SELECT coalesce(t.fk_nivelensino, n.fk_nivelensino, 0) FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", idTurma))
            Dim aprendizagem = ImpressoesService.GetDTAprendizagem(idAluno, nivel, temProfissional, nomeEscolaProfissional, anoCurricular123)
            Dim cidadania = ImpressoesService.GetDTCidadania(idAluno, nivel, temProfissional, nomeEscolaProfissional, anoCurricular123)
            If aprendizagem.Rows.Count = 0 AndAlso cidadania.Rows.Count = 0 Then Return Nothing
            Dim rpt As New Telerik.Reporting.Report With {.Name = If(String.IsNullOrEmpty(nomeReduzido), "EB230", nomeReduzido), .DocumentName = "Registos para certificado", .DataSource = aprendizagem}
            rpt.ReportParameters("Aluno").Value = CStr(If(Db.S("SELECT nome FROM identaluno WHERE pk_identaluno = @a", "a", idAluno), ""))
            rpt.ReportParameters("AnoLetivo").Value = anoLetivo & "/" & (anoLetivo + 1)
            Dim sub1 As New Telerik.Reporting.Report With {.Name = "Cidadania", .DocumentName = "Cidadania e desenvolvimento", .DataSource = cidadania}
            rpt.Items.Add(New Telerik.Reporting.SubReport With {.Name = "Cidadania", .ReportSource = New Telerik.Reporting.InstanceReportSource With {.ReportDocument = sub1}})
            Return rpt
        End Function

    End Class

End Namespace
