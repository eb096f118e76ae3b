' A report button that builds one PDF from per-discipline pages for a class. A click or
' Print(send) runs the parameterless Print, which checks the session report and opens one of two
' dialogs: one for schools the SingularCases check marks as using semesters, one otherwise. The
' dialog callback, Imprime or ImprimeSemestres, fills the session report's discipline list and
' builds an ordered column list for each distinct discipline. Generate or GenerateSemestre turns
' each list into a page through AddPage. Finally one PublishWithFileName call combines the pages
' and keeps the bytes in _pdf. _send and _printAllDiscip are read only inside the callbacks.
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Collections

Public Class EB115
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Starts as True, so a plain button click publishes with send True. Print(send) overwrites it
    ''' before the flow starts, and it is read only at the final publish step.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by the last PublishWithFileName call. It is set only at the end of
    ''' a dialog callback, so it stays Nothing until a callback completes.
    ''' </summary>
    Private _pdf As Byte()

    ''' <summary>
    ''' Fixed at construction. When True, the callbacks replace the session's discipline list with
    ''' every discipline of the class instead of appending the selected one.
    ''' </summary>
    Private _printAllDiscip As Boolean

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(printAllDiscip As Boolean)
        ' The button text comes from the certification helper, using this instance's ToString and
        ' the literal "EB115".
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB115")
        ButtonToolTip = "Registo de Avaliação Intercalar"

        ' Clicks are routed to the private parameterless Print, not to Print(send).
        SetActionToPrintClick(AddressOf Print)

        _printAllDiscip = printAllDiscip
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Computed again on every read from the current ButtonText. It serves as the page
            ' title and as the published file name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Runs the same flow as a click, but with the caller's send flag. _pdf is filled by the dialog
    ''' callback, not by this method directly.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The empty array declares no teaching levels for this report.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Each enum value is first mapped to False, and then only Turma and Disciplina are set
            ' to True. A new enum member would therefore appear here as False.
            Dim res As New Generic.Dictionary(Of ReportDataNeeded, Boolean)

            For Each rdn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(rdn) = False
            Next
            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.Disciplina) = True

            Return res
        End Get
    End Property

    Private Sub Print()
        Dim sh As SessionHelper = SessionHelper.GetFromSession()
        ' A class id above zero counts as a selected class.
        Dim c1 As Boolean = sh.Report.FK_Turma > 0
        ' A discipline counts as selected either by a single positive id or by a non-empty
        ' discipline list in the session report.
        Dim c2 As Boolean = sh.Report.FK_Disciplina > 0 OrElse sh.Report.GetDisciplinas().Count > 0

        If Not c1 OrElse Not c2 Then
            MyMsg.W("Não indicou a turma e/ou disciplina(s).")
            Return
        End If

        ' Semester-organized schools get a dialog that returns period objects. Other schools get
        ' one that returns a single period number.
        If (Vars.SingularCases.EscolaUsaSemestres(sh.AnoLectivo.Inteiro)) Then
            Dim x As New JEscolhe_Momento_Dominio(sh.Report.FK_Turma)
            x.SelecionouOpcoes = AddressOf ImprimeSemestres
            x.ShowDialog()
        Else
            Dim x As New JEscolhe_Periodo_Dominio()
            x.SelecionouOpcoes = AddressOf Imprime
            x.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' periodo 1, 2 or 3 narrows the range to that period alone. Any other value keeps the defaults
    ''' c1=1 and c2=3, so all three periods are checked and printed. For example, periodo 2 gives
    ''' c1=c2=2.
    ''' </summary>
    Private Sub Imprime(periodo As Int32, dominios As Boolean, soMatriculados As Boolean)
        Dim sh As SessionHelper = SessionHelper.GetFromSession()

        Dim c1 As Int32 = 1
        Dim c2 As Int32 = 3
        Select Case periodo
            Case 1
                c1 = 1
                c2 = 1
            Case 2
                c1 = 2
                c2 = 2
            Case 3
                c1 = 3
                c2 = 3
        End Select
        ' Every period in the range must have an interim date for the class. The first missing
        ' date aborts before the discipline list is touched or any page is added.
        For i As Int32 = c1 To c2
            If Not InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(i, sh.Report.FK_Turma) Then
                MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do período não está definida.")
                Return
            End If
        Next

        Dim srcCurriculoService As New InovarServices.EnsinoBasico.CurriculosService
        Dim srcTurmaService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout

        ' Both branches add disciplines with the offer/shift argument and the last argument as 0.
        ' Only the selected-discipline branch passes the session's FK_OfertaTurno.
        If (_printAllDiscip) Then
            sh.Report.ResetDisciplinas()
            srcTurmaService.DaListaDisciplinasTurmaEDeEnsinoArticulado(sh.Report.FK_Turma, True).
                ForEach(Sub(x) sh.Report.AddDisciplina(x.PK_Disciplina, 0, x.Disciplina, 0))
        Else
            sh.Report.AddDisciplina(sh.Report.FK_Disciplina, sh.Report.FK_OfertaTurno, "", 0)
        End If

        ' This runs after both branches, so when FK_Disciplina is 0 (the selection came from a
        ' list) the id the Else branch just added is passed to RemoveDisciplina.
        sh.Report.RemoveDisciplina(0)

        ' Distinct by DisciplinaId means a discipline added twice still yields one page. The
        ' matrix id is then looked up per class and discipline.
        For Each pkDis As Integer In sh.Report.GetDisciplinas.Distinct(Function(x) x.DisciplinaId)
            Dim pkMatriz As Integer = srcTurmaService.DaPKMatrizCurricular(sh.Report.FK_Turma, pkDis)
            Dim pars = srcCurriculoService.
                DaListaParametrosDisciplinaCurriculoBasicoOuSecundario(pkMatriz, sh.AnoLectivo.Inteiro)

            Dim colunas As New List(Of InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder)
            ' For each period, every distinct area contributes an optional domain header column,
            ' then one column per parameter, and each period ends with a level column. Two areas
            ' with 3 and 2 parameters and dominios True give 2+5+1 = 8 columns per period.
            For x As Int32 = c1 To c2
                For Each ipk As Int32 In pars.Select(Function(i) i.FK_AreaParametroCurriculoDisciplina).Distinct
                    Dim copyIpk As Int32 = ipk

                    If (dominios) Then
                        ' The domain name and matrix for the header come from the first parameter
                        ' in this area.
                        Dim d As InovarServices.DALDTOs.DTOParametroCurriculoDisciplina =
                            pars.Where(Function(pp) pp.FK_AreaParametroCurriculoDisciplina = copyIpk).FirstOrDefault()

                        ' An empty domain name is printed as "Sem Domínio". The header flag is
                        ' True and the level flag is False.
                        colunas.Add(New InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder(copyIpk, 0,
                                                                                     If(d.Nome_Dominio = "",
                                                                                        "Sem Domínio",
                                                                                        d.Nome_Dominio),
                                                                                     d.FK_MatrizCurricular, True, False,
                                                                                     x))
                    End If

                    For Each k As InovarServices.DALDTOs.DTOParametroCurriculoDisciplina In
                        pars.Where(Function(pp) pp.FK_AreaParametroCurriculoDisciplina = copyIpk)

                        colunas.Add(New InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder(copyIpk,
                                                                                     k.PK_ParametroCurriculoDisciplina,
                                                                                     k.Parametro,
                                                                                     k.FK_MatrizCurricular, False, False,
                                                                                     x))
                    Next
                Next

                ' The closing level column uses 0 for both area and parameter ids and the
                ' discipline's own matrix id. Only this column has the last flag set to True.
                colunas.Add(New InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder(
                            0, 0, "Nível do " & x & "º Período", pkMatriz, False, True, x))
            Next

            ' Each period always adds a level column, and Imprime always iterates at least one
            ' period, so this test passes here for every discipline.
            If (colunas.Count <> 0) Then
                Generate(sh.Report.FK_Turma, pkDis, colunas, soMatriculados)
                colunas.Clear()
            End If
        Next

        ' All pages added across the disciplines are published in a single call, whose bytes
        ' replace any earlier PDF.
        _pdf = PublishWithFileName(_send, DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio, False)
    End Sub

    Private Sub Generate(pkturma As Integer, pkdisciplina As Integer, colunas As List(Of InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder), soMatriculados As Boolean)
        ' Generate loads the table and the named variables for one class and discipline using the
        ' given column layout and the enrolled-only flag.
        Dim dto As InovarServices.EnsinoBasico.Impressao.EB115.DTO = New InovarServices.EnsinoBasico.Impressao.EB115().Listar(pkturma, pkdisciplina, colunas, soMatriculados)

        Dim usf As New InovarServices.GLOBAL_.UtilService
        Dim pc As New Relatorios.Alunos.EB115.PintarColunas()
        Dim fp As New Relatorios.Alunos.EB115.Formula.Parametros()

        ' The same variable dictionary populates both the column painter and the header formula
        ' parameters before the report object is built.
        usf.SetValuesOfDictionaryTo(dto.Variavies, pc)
        usf.SetValuesOfDictionaryTo(dto.Variavies, fp)

        ' The header values are read by key, so the DTO must supply AnoLectivo, NomeTurma,
        ' CicloEnsino, DL, Disciplina and Ano.
        Dim rel As New Relatorios.Alunos.EB115.Relatorio(NomeReduzidoRelatorio,
                                                         dto.Variavies("AnoLectivo").ToString(),
                                                         dto.Variavies("NomeTurma").ToString(),
                                                         dto.Variavies("CicloEnsino").ToString(),
                                                         dto.Variavies("DL").ToString(),
                                                         dto.Variavies("Disciplina").ToString(),
                                                         dto.Variavies("Ano").ToString(), pc)
        rel.AddSource(dto.Tabela)
        rel.SetCabecalhoDaTabela(fp)
        rel.SetToReport()
        ' Appends this discipline's page to the pages that the final PublishWithFileName combines.
        AddPage(rel, DownloadContentType.Pdf, False)

        ' The table is disposed only after AddPage, its last use here.
        dto.Tabela.Dispose()
    End Sub


    ''' <summary>
    ''' This follows Imprime's discipline handling but builds columns from the chosen period
    ''' objects. It does no interim-date check and forwards the discipline group and type to the DTO
    ''' query.
    ''' </summary>
    Private Sub ImprimeSemestres(periodos As List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo), dominios As Boolean, soMatriculados As Boolean)
        Dim sh As SessionHelper = SessionHelper.GetFromSession()

        Dim srcCurriculoService As New InovarServices.EnsinoBasico.CurriculosService
        Dim srcTurmaService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout

        If (_printAllDiscip) Then
            sh.Report.ResetDisciplinas()
            srcTurmaService.DaListaDisciplinasTurmaEDeEnsinoArticulado(sh.Report.FK_Turma, True).
                ForEach(Sub(x) sh.Report.AddDisciplina(x.PK_Disciplina, 0, x.Disciplina, 0))

        Else
            sh.Report.AddDisciplina(sh.Report.FK_Disciplina, sh.Report.FK_OfertaTurno, "", 0)
        End If

        sh.Report.RemoveDisciplina(0)

        For Each pkDis As Integer In sh.Report.GetDisciplinas.Distinct(Function(x) x.DisciplinaId)
            Dim pkMatriz As Integer = srcTurmaService.DaPKMatrizCurricular(sh.Report.FK_Turma, pkDis)
            ' Loads the correspondence row found by matrix id. Its Fk_TipoDisciplina is forwarded
            ' to GenerateSemestre.
            Dim whis As New InovarDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario(InovarDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, pkMatriz)
            ' The matrix is loaded only to supply Fk_GrupoOpcaoDisciplinar to GenerateSemestre.
            Dim matrizCurricular As New InovarDal.DALENSINOBASICO.MatrizCurricular(pkMatriz)

            Dim pars = srcCurriculoService.
                DaListaParametrosDisciplinaCurriculoBasicoOuSecundario(pkMatriz, sh.AnoLectivo.Inteiro)

            Dim colunas As New List(Of InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder)
            For Each periodo As InovarDal.IdentOrmModel.OrganizacaoPeriodo In periodos
                For Each ipk As Int32 In pars.Select(Function(i) i.FK_AreaParametroCurriculoDisciplina).Distinct
                    Dim copyIpk As Int32 = ipk

                    If (dominios) Then
                        Dim d As InovarServices.DALDTOs.DTOParametroCurriculoDisciplina =
                            pars.Where(Function(pp) pp.FK_AreaParametroCurriculoDisciplina = copyIpk).FirstOrDefault()

                        colunas.Add(New InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder(copyIpk, 0,
                                                                                     If(d.Nome_Dominio = "",
                                                                                        "Sem Domínio",
                                                                                        d.Nome_Dominio),
                                                                                     d.FK_MatrizCurricular, True, False,
                                                                                     periodo))
                    End If

                    For Each k As InovarServices.DALDTOs.DTOParametroCurriculoDisciplina In
                        pars.Where(Function(pp) pp.FK_AreaParametroCurriculoDisciplina = copyIpk)

                        colunas.Add(New InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder(copyIpk,
                                                                                     k.PK_ParametroCurriculoDisciplina,
                                                                                     k.Parametro,
                                                                                     k.FK_MatrizCurricular, False, False,
                                                                                     periodo))
                    Next
                Next

                ' The level column label is built from the period's short interim designation, not
                ' from a period number.
                colunas.Add(New InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder(
                            0, 0, ("Nível do " & periodo.DesignacaoExtensaIntercalarCurta), pkMatriz, False, True, periodo))
            Next

            ' An empty periodos list leaves colunas empty, so no page is added for the discipline,
            ' yet the publish below still runs.
            If (colunas.Count <> 0) Then
                GenerateSemestre(sh.Report.FK_Turma, pkDis, colunas, soMatriculados, matrizCurricular.Fk_GrupoOpcaoDisciplinar, whis.Fk_TipoDisciplina)
            End If
        Next

        _pdf = PublishWithFileName(_send, DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio, False)
    End Sub

    Private Sub GenerateSemestre(pkturma As Integer, pkdisciplina As Integer, colunas As List(Of InovarServices.EnsinoBasico.Impressao.EB115.DTOBuilder), soMatriculados As Boolean, pkGrupo As Integer, pkTipo As Integer)
        ' This matches Generate, except that ListarSemestre also receives the discipline group and
        ' type ids.
        Dim dto As InovarServices.EnsinoBasico.Impressao.EB115.DTO = New InovarServices.EnsinoBasico.Impressao.EB115().ListarSemestre(pkturma, pkdisciplina, colunas, soMatriculados, pkGrupo, pkTipo)

        Dim usf As New InovarServices.GLOBAL_.UtilService
        Dim pc As New Relatorios.Alunos.EB115.PintarColunas()
        Dim fp As New Relatorios.Alunos.EB115.Formula.Parametros()

        usf.SetValuesOfDictionaryTo(dto.Variavies, pc)
        usf.SetValuesOfDictionaryTo(dto.Variavies, fp)

        Dim rel As New Relatorios.Alunos.EB115.Relatorio(NomeReduzidoRelatorio,
                                                         dto.Variavies("AnoLectivo").ToString(),
                                                         dto.Variavies("NomeTurma").ToString(),
                                                         dto.Variavies("CicloEnsino").ToString(),
                                                         dto.Variavies("DL").ToString(),
                                                         dto.Variavies("Disciplina").ToString(),
                                                         dto.Variavies("Ano").ToString(), pc)
        rel.AddSource(dto.Tabela)
        rel.SetCabecalhoDaTabela(fp)
        rel.SetToReport()
        AddPage(rel, DownloadContentType.Pdf, False)

        dto.Tabela.Dispose()
    End Sub

End Class
