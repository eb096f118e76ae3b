' Builds the secondary-school terms report for the student in the session report, listing the
' external exams that carry a grade. The button opens a pre-print dialog for print date and
' signature options. PrintFrom then either asks whether to print all exams or only the selected
' one, or goes straight to FillContent. FillContent refreshes cached school data through Printt
' and turns each exam into a row of the shared _DT table. ImprimeMapa020 combines those rows with
' the student's active secondary qualification into a page. Publish, given _send, produces the
' result stored in _pdf.
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarDal
Imports Relatorios.Alunos

Public Class S20
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' True for button clicks; Print(send) changes it for callers that want the bytes returned.
    ''' </summary>
    Private _send As Boolean = True

    Private _pdf As Byte()

    Public Shadows ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property

    Public Sub New()

        MyBase.New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S06")
        ButtonToolTip = "Termos"
        Me.SetActionToPrintClick(AddressOf Print)


    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Only Aluno is required; every other ReportDataNeeded value is listed as False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each x In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(x) = False
            Next
            dic(ReportDataNeeded.Aluno) = True

            Return dic
        End Get
    End Property

    Private Sub Print()
        ' Printing continues in PrintFrom, which receives the user's choices for the print date
        ' and the signatures.
        PrePrint.Open(AddressOf PrintFrom, {PrePrint.Opcao.MostraDataImpressao,
                                            PrePrint.Opcao.MostraAssinaturas})
    End Sub

    ''' <summary>
    ''' These school fields, like the ones declared further down, are state filled by Printt and
    ''' read later by ImprimeMapa020. They only hold current values after FillContent has run
    ''' Printt.
    ''' </summary>
    Dim nomeEscola As String
    Dim tipoOrgao As String
    Dim tipoadmin As String

    Private Sub PrintFrom(data As PrePrintDTO)

        Dim report = SessionHelper.GetFromSession.Report

        ' Kept in a field because the date flag is applied in ImprimeMapa020, several calls later.
        ' The signature flag is passed along as an argument instead.
        Me.mostraData = data.MostraDataImpressao

        Dim lExames = report.lExamesExternosSecundario
        Dim exame = report.exameExternoSecundario
        Dim idAluno = report.FK_Aluno

        ' The choice is only offered when there is more than one exam and one of them is selected;
        ' both answers call back with the signature flag. In every other case the whole list is
        ' printed, which also covers a single exam.
        If lExames.Count > 1 And exame IsNot Nothing Then

            MyMsg.Op("Deseja imprimir?", "Todos os exames", "Só o exame selecionado",
                 AddressOf PrintAll, data.MostraAssinaturas, AddressOf PrintOne, data.MostraAssinaturas)

        Else

            FillContent(lExames, report.FK_Aluno, data.MostraAssinaturas)

        End If


    End Sub

    ''' <summary>
    ''' Prints a one-item list built from the exam currently selected in the session report.
    ''' </summary>
    Private Sub PrintOne(mostraAssinaturas As Boolean)
        Dim report = SessionHelper.GetFromSession.Report
        Dim exame = report.exameExternoSecundario
        FillContent(New List(Of InovarServices.DALDTOs.DTODisciplinaParaExame) From {exame},
                    report.FK_Aluno,
                    mostraAssinaturas)
    End Sub

    Private Sub PrintAll(mostraAssinaturas As Boolean)

        Dim report = SessionHelper.GetFromSession.Report
        Dim lExames = report.lExamesExternosSecundario

        FillContent(lExames, report.FK_Aluno, mostraAssinaturas)


    End Sub

    ''' <summary>
    ''' Copies school and session values into fields so each FillContent run uses current data. It
    ''' must run before ImprimeMapa020 reads tipoOrgao, tipoadmin and the other fields.
    ''' </summary>
    Private Sub Printt()
        anolectivo = SessionHelper.GetFromSession.AnoLectivo.Texto
        moradaEscola = ApplicationHelper.GetFromApplication.Escola.Morada & " - " & ApplicationHelper.GetFromApplication.Escola.CodigoPostal
        telefone = ApplicationHelper.GetFromApplication.Escola.Telefone
        fax = ApplicationHelper.GetFromApplication.Escola.Fax
        email = ApplicationHelper.GetFromApplication.Escola.Email
        tipoadmin = ApplicationHelper.GetFromApplication.Escola.TipoChefeServicosAdministrativos
        tipoOrgao = ApplicationHelper.GetFromApplication.Escola.TipoOrgaoGestao

        nomeEscola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao

        dtLogos = ApplicationHelper.GetFromApplication.Logo
    End Sub

    Dim dtLogos As New System.Data.DataTable
    Dim anolectivo As String
    Dim moradaEscola As String
    Dim telefone As String
    Dim fax As String
    Dim email As String
    Dim mostraData As Boolean

    ''' <summary>
    ''' Rows built by FillContent and read by ImprimeMapa020. The table is rebuilt on every call, so
    ''' earlier runs leave no rows behind.
    ''' </summary>
    Dim _DT As New DataTable

    ''' <summary>
    ''' Public entry point that callers can also use with their own exam list; the result of Publish
    ''' is left in _pdf.
    ''' </summary>
    Public Sub FillContent(tags As List(Of InovarServices.DALDTOs.DTODisciplinaParaExame),
                           idAluno As Integer,
                           mostraAssinaturas As Boolean)

        Printt()

        _DT = New DataTable()
        _DT.Columns.Add("Disciplina", GetType(String))
        _DT.Columns.Add("Formacao", GetType(String))
        _DT.Columns.Add("AnoEscolar", GetType(String))
        _DT.Columns.Add("AnoLectivo", GetType(String))

        _DT.Columns.Add("CFInterna", GetType(String))
        _DT.Columns.Add("Exame_ProvaEscritaPratica", GetType(String))
        _DT.Columns.Add("Exame_ProvaPraticaOral", GetType(String))
        _DT.Columns.Add("ExameClassificacao", GetType(String))
        _DT.Columns.Add("CFDisciplina", GetType(String))
        _DT.Columns.Add("Data", GetType(String))
        _DT.Columns.Add("IsFormacao", GetType(Boolean))

        _DT.AcceptChanges()

        For Each x In tags

            Dim dis As New DALENSINOBASICO.Disciplina(x.Pk_Disciplina)
            Dim tipo As String = ""

            ' Fk_Tipo 1 or 2 is labelled "Geral" and 3 to 6 "Específica"; any other value stays
            ' blank. An ingresso exam is relabelled whatever its type.
            Select Case x.Fk_Tipo
                Case 1, 2 : tipo = "Geral"
                Case 3, 4, 5, 6 : tipo = "Específica"
            End Select

            If x.Ingresso = True Then
                tipo = "Prova de ingresso"
            End If
            Dim util As New InovarServices.GLOBAL_.UtilService
            Dim nota1F, nota2F As Double
            ' Raw grades are divided by 10 and rounded half away from zero, e.g. 145 becomes 14.5
            ' and then 15, while 144 gives 14.
            nota1F = (util.CDouble(x.NotaFinal1F) / 10)
            nota1F = System.Math.Round(nota1F, 0, MidpointRounding.AwayFromZero)
            nota2F = (util.CDouble(x.NotaFinal2F) / 10)
            nota2F = System.Math.Round(nota2F, 0, MidpointRounding.AwayFromZero)

            Dim faseExame = " (Exame 1ª Fase)"
            Dim notaf = nota1F

            ' A first-phase grade that rounds to 0 falls back to the second phase and its label.
            ' If that also rounds to 0, the exam produces no row.
            If nota1F = 0 Then
                notaf = nota2F
                faseExame = " (Exame 2ª Fase)"
            End If

            If notaf > 0 Then

                ' Values follow the column order above. The exam column shows the raw grade of the
                ' phase used, and the rounded grade fills both ExameClassificacao and
                ' CFDisciplina. Data and the oral test stay empty. IsFormacao is False for
                ' ingresso exams and True otherwise.
                _DT.Rows.Add(dis.NomeExtenso & faseExame, tipo, anolectivo, anolectivo, x.CIF,
                             If(nota1F <> 0, x.NotaFinal1F, x.NotaFinal2F), "", notaf, notaf, "", CBool(If(x.Ingresso, 0, 1)))

            End If

        Next

        ImprimeMapa020(idAluno, mostraAssinaturas)

        _pdf = Publish(_send, DownloadContentType.Pdf, ".pdf")

    End Sub

#Region "Mapa 06"
    Private Sub ImprimeMapa020(idAluno As Integer, mostraAssinaturas As Boolean)

        Dim util As New InovarServices.GLOBAL_.UtilService
        Dim service As New InovarServices.EnsinoSecundario.CurriculosService
        Dim serviceAluno As New InovarServices.GLOBAL_.AlunoService
        Dim cpSerAluno As New InovarServices.EnsinoSecundario.SecundarioService

        Dim aluno As New DALIDENT.IdentAluno(idAluno)
        ' Loads the student's qualification records whose Activo is not 0; the first one supplies
        ' the curriculum for the qualification data and the course.
        Dim collHabil As DALIDENT.HabilitacoesSecundarioCollection = DALIDENT.DB.Select.From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)()
        If collHabil.Count <> 0 Then

            Dim oHabil As DALIDENT.HabilitacoesSecundario = collHabil.FirstOrDefault

            Dim dtoHab As InovarServices.DALDTOs.DTOHabilitacoesSecundario = serviceAluno.DaHabilitacoesSecundario(idAluno, oHabil.Fk_Curriculo)
            If dtoHab IsNot Nothing Then

                Dim _Curso As New DALENSINOBASICO.Curso(oHabil.Fk_Curriculo)
                ' isCT is True when the course code is neither scientific-humanistic nor in the
                ' qualitative-assessment list. isArt selects the artistic wording for the project
                ' test, and temMedia is True when the average with Educação Física is non-zero.
                Dim isCT As Boolean = (Not InovarServices.EnsinoSecundario.CodigosCursoSecundario.IsCientificoHumanistico(_Curso.Codigo_Interno)) AndAlso (Not InovarServices.MacauService.GetCodigosInternosAvaliacaoQualitativa.Contains(_Curso.Codigo_Interno))
                Dim isArt As Boolean = InovarServices.EnsinoSecundario.CodigosCursoSecundario.IsArtistico(_Curso.Codigo_Interno)
                Dim temMedia As Boolean = dtoHab.Nota_MediaComEF <> 0

                Dim naturalidade = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(idAluno)


                ' A page is added only when at least one exam produced a row and the student has
                ' both an active qualification and qualification data.
                If _DT.Rows.Count <> 0 Then

                    Using Motivo = New Relatorios.Alunos.SEC006.Relatorio("SEC006")

                        ' Each _DT row becomes a typed formula object, and the loop below stamps
                        ' the same student, course and qualification fields onto every one.
                        Dim data = _DT.ToTypedList(Of Relatorios.Alunos.SEC006.Formula)


                        Dim DataDiploma As String = ""
                        ' 01-01-1900 marks an unset diploma date and is printed as blank; DataPAT
                        ' is likewise left unset when it equals 1900-01-01.
                        If dtoHab IsNot Nothing AndAlso dtoHab.Data_Diploma <> "01-01-1900" Then
                            DataDiploma = dtoHab.Data_Diploma
                        End If

                        Dim PAT = util.CDouble(dtoHab.PAT)
                        Dim PATExtenso = ""

                        ' A zero PAT grade leaves the spelled-out text empty; any other grade is
                        ' spelled out by PorExtenso and wrapped in parentheses.
                        If PAT <> 0 Then
                            PATExtenso = "(" & util.PorExtenso(PAT) & ")"
                        End If

                        Dim MedFin = ""
                        ' With a non-zero average without Educação Física, the sentence gives both
                        ' averages with their spelled-out forms; otherwise it gives only the
                        ' average with Educação Física.
                        If dtoHab.NotaMediaSemEF <> 0 Then
                            MedFin = "Em face das classificações na avaliação sumativa obtidas em todas as disciplinas que constituem o Curso do Ensino Secundário, o aluno concluiu-o com média de " & dtoHab.NotaMediaSemEF & " (" & util.PorExtenso(dtoHab.NotaMediaSemEF) & ") valores sem considerar a disciplina de Educação Física e com média de " & dtoHab.Nota_MediaComEF & " (" & util.PorExtenso(dtoHab.Nota_MediaComEF) & ") valores com o contributo de Educação Física."

                        Else
                            MedFin = "Em face das classificações na avaliação sumativa obtidas em todas as disciplinas que constituem o Curso do Ensino Secundário, o aluno concluiu-o com média de " & dtoHab.Nota_MediaComEF & " (" & util.PorExtenso(dtoHab.Nota_MediaComEF) & ") valores."
                        End If

                        For Each formula In data

                            ' FillContent always writes an empty string into the Data column, so
                            ' this copies "" from the first row.
                            formula.Data = _DT.Rows(0)("data").ToString
                            formula.Prova = If(isArt, "PROVA DE APTIDÃO ARTÍSTICA", "PROVA DE APTIDÃO TECNOLÓGICA")

                            formula.CargoDireccao = tipoOrgao
                            formula.CargoServicosAdmin = tipoadmin
                            formula.Concelho = naturalidade.Naturalidade.Concelho
                            ' Removes the word "Curso" from the course name in the printed text.
                            formula.Curso = _Curso.Nome.Replace("Curso", "")
                            formula.DataDiploma = DataDiploma
                            formula.Distrito = naturalidade.Naturalidade.Distrito
                            formula.NomeAluno = aluno.Nome
                            formula.NomeMae = aluno.Mae
                            formula.NomePai = aluno.Pai
                            formula.NumProcessAluno = aluno.NumeroProcesso
                            formula.Naturalidade = naturalidade.Naturalidade.NaturalidadePais
                            formula.MediaFinalCurso = MedFin
                            formula.IdentifPAT = dtoHab.Projecto
                            If dtoHab.DataPAT <> #1/1/1900# Then
                                formula.DataPAT = dtoHab.DataPAT.To_ddmmyyyy_ZeroPadded
                            End If
                            formula.ClassificacaoFinalPAT = PATExtenso
                        Next

                        ' Course type and average flags, the rows with the signature option, and
                        ' the stored date option are all set before the page is added.
                        Motivo.SetTecnologicoEMedia(isCT, temMedia)
                        Motivo.SetToReport(data, mostraAssinaturas)

                        Motivo.SetMostraData(Me.mostraData)

                        Me.AddPage(Motivo)

                    End Using
                End If
            End If
        End If
    End Sub

#End Region

End Class
