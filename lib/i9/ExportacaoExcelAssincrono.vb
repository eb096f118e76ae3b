Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports i9.ExcelManager

Namespace InovarServices.GLOBAL_

    ''' <summary>The asynchronous lessons of a class (aulaassincrona) in Excel (EB217).</summary>
    Public NotInheritable Class ExportacaoExcelAssincrono

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A workbook with the class's asynchronous lessons between the dates given (both
        ''' included), by date: Data, Disciplina, Professor, Tempos, Sumário; the subjects of the
        ''' professional courses for that application, the regular ones otherwise.
        ''' </summary>
        Public Shared Function GetExcel(pkTurma As Integer, app As AppItem, dataInicio As Date, dataTermo As Date) As PrettyXLSX
            Dim dt = SQL.Q(BdItem.Inovar,
                "SELECT a.data, CASE WHEN @prof THEN coalesce(pd.nomeextenso, '') ELSE coalesce(d.nomeextenso, '') END AS disciplina, coalesce(p.nome, '') AS professor, " &
                "coalesce(a.tempos, 1) AS tempos, coalesce(a.sumario, '') AS sumario " &
                "FROM aulaassincrona a LEFT JOIN disciplina d ON d.pk_disciplina = a.fk_disciplina LEFT JOIN profissional.disciplina pd ON pd.pk_disciplina = a.fk_disciplina " &
                "LEFT JOIN professor p ON p.pk_professor = a.fk_professor " &
                "WHERE a.fk_turma = @t AND coalesce(a.aplicacao, @app) = @app AND a.data::date BETWEEN @i AND @f ORDER BY a.data, 2",
                SQL.Parameter("prof", app = AppItem.Profissional), SQL.Parameter("t", pkTurma), SQL.Parameter("app", CInt(app)),
                SQL.Parameter("i", dataInicio.Date), SQL.Parameter("f", dataTermo.Date))
            Dim x As New PrettyXLSX()
            x.CreatSingleShet("Aulas assíncronas")
            x.AddRow({New PrettyXLSX.Cell("Data"), New PrettyXLSX.Cell("Disciplina"), New PrettyXLSX.Cell("Professor"), New PrettyXLSX.Cell("Tempos"), New PrettyXLSX.Cell("Sumário")})
            For Each r As DataRow In dt.Rows
                x.AddRow({New PrettyXLSX.Cell(If(IsDBNull(r("data")), "", CDate(r("data")).ToString("dd-MM-yyyy HH:mm"))), New PrettyXLSX.Cell(CStr(r("disciplina"))),
                          New PrettyXLSX.Cell(CStr(r("professor"))), New PrettyXLSX.Cell(CInt(r("tempos"))), New PrettyXLSX.Cell(CStr(r("sumario")))})
            Next
            x.AutoFitAllSheetColumns()
            Return x
        End Function

    End Class

End Namespace
