' Two report buttons read the selected student from the session, load that student's data through
' services and data-access objects, fill a report formula, and publish it. The published bytes are
' kept in _pdf and exposed through PDF. AO_23 first opens an options dialog, and the dialog's
' callback supplies the requested documents, notes, expected date, output type and an optional
' relative before it builds a request paragraph. AO_25 goes straight to a per-subject grade sheet
' with a rounded average of the numeric final grades. Both stop with a warning when the session
' holds no student.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.Angola

''' <summary>
''' Report button that builds a request letter from dialog choices plus student, enrolment and
''' guardian data.
''' </summary>
Public Class AO_23
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to Publish on every print. It starts True and keeps whatever the last Print(send)
    ''' call set, including for later clicks of the button.
    ''' </summary>
    Dim _send As Boolean = True

    ''' <summary>
    ''' Holds the bytes returned by the last Publish and stays Nothing until a report has been
    ''' published.
    ''' </summary>
    Dim _pdf As Byte()

    Dim _Tipo As [Shared].DownloadContentType

    Dim _Extensao As String
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The long report name is the tooltip text, so changing the tooltip in the constructor
            ' changes this name too.
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Sets the flag and then follows the same path as a click, so the report is only produced once
    ''' the dialog calls back.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPrint_Click()
    End Sub
    Dim _HasObservacoes As Boolean

    Public Property HasObservacoes() As Boolean
        Get
            Return _HasObservacoes
        End Get
        Set(value As Boolean)
            _HasObservacoes = value
        End Set
    End Property
    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Nivel_4_EnsinoGeral}
        End Get
    End Property
    ''' <summary>
    ''' Starts every ReportDataNeeded value at False and then turns on only Aluno, so callers know a
    ''' student selection is the one requirement.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                d(item) = False
            Next

            d(ReportDataNeeded.Aluno) = True
            Return d
        End Get
    End Property
    ''' <summary>
    ''' The button text is built from the class's ToString and the code "AO23", and clicking is
    ''' wired to btPrint_Click.
    ''' </summary>
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO23")
        Me.ButtonToolTip = "Requerimento"
        SetActionToPrintClick(AddressOf btPrint_Click)
    End Sub

    ''' <summary>
    ''' The dialog's PassaInformacao delegate binds to the Print overload whose parameters match it,
    ''' so the report is built inside that callback.
    ''' </summary>
    Public Overridable Sub btPrint_Click()
        Dim inputForm = New JOpcoesAO23() With {.PassaInformacao = AddressOf Print}
        inputForm.ShowDialog()

    End Sub

    ''' <summary>
    ''' A zero FK_Aluno means no student was chosen, so the user gets a warning and nothing is
    ''' printed. FK_Matricula is passed on unchecked.
    ''' </summary>
    Private Sub Print(listaDocs As List(Of String), observacoes As String, dataPrevista As Date, tipo As [Shared].DownloadContentType, parentesco As String, nome As String)

        Dim sh = SessionHelper.GetFromSession()
        If sh.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
            Return
        End If

        ImprimeMapa(sh.Report.FK_Matricula, sh.Report.FK_Aluno, listaDocs, observacoes, dataPrevista, tipo, parentesco, nome)

    End Sub

    Private Sub ImprimeMapa(idMatricula As Integer, pkAluno As Integer, listaDocs As List(Of String), observacoes As String, dataPrevista As Date, tipoDoc As [Shared].DownloadContentType, parentesco As String, nome As String)

        ' The wait cursor is set here and is not reset in this method.
        Me.Cursor = Cursors.WaitCursor

        Dim mservice As New MatriculaService()
        Dim uservice As New GLOBAL_.UtilService()
        Dim aservice As New GLOBAL_.AlunoService()
        Dim eservice As New GLOBAL_.EscolaService()
        Dim nomeEE As String = ""
        Dim numeros As String = ""
        Dim turmas As String = ""
        Dim numalu As String = ""
        Dim tipoParentesco As Integer = 0
        ' This default relationship text is used only when the guardian comes from the enrolment.
        Dim parentescodesc As String = "encarregado(a) de educação"

        Dim aserv As New InovarServices.EnsinoBasico.AlunoService
        Dim DadosAluno As DALDTOs.DTOMoradaNaturalidadeAluno = aserv.Get_DadosMoradaNaturalidade(pkAluno)

        Dim _report As New DTOReport


        Dim mat As New InovarDal.DALENSINOBASICO.Matricula(idMatricula)
        ' The enrolment's guardian is used only when one is linked and the dialog gave no
        ' relationship. Otherwise the dialog's name and relationship are used as given. For
        ' example, nome "X" with parentesco "pai" makes the text start "X, pai do(a) aluno(a)…".
        ' In that branch tipoParentesco stays 0.
        If mat.Fk_EncarregadoEducacaoHasValue And parentesco = "" Then
            Dim ee As DALDTOs.DTOEncEducacao = mservice.DaDadosEncarregadoEducacao(mat.Fk_EncarregadoEducacao)
            nomeEE = ee.Nome
            tipoParentesco = ee.Tipo

        Else
            nomeEE = nome
            parentescodesc = parentesco

        End If

        Dim dadosAluno2 As New InovarDal.DALIDENT.IdentAluno(pkAluno)
        ' Each entry is split on "#", so it must have at least four fields. Fields 0 and 1 from
        ' all entries are joined with " / ", while numalu keeps only the last entry's field 3. For
        ' example, "A#1#x#05" and "B#2#y#12" give turmas "A / B", numeros "1 / 2" and numalu "12".
        Dim aa As List(Of String) = aservice.DaAnoTurmaAluno(pkAluno, _report.MySession.AnoLectivo.Inteiro)
        For i1 = 0 To aa.Count - 1
            Dim s() As String = Split(aa(i1), "#")
            If Trim(turmas) = "" Then
                turmas = s(0)
            Else
                turmas = turmas & " / " & s(0)
            End If

            If Trim(numeros) = "" Then
                numeros = s(1)
            Else
                numeros = numeros & " / " & s(1)
            End If
            ' Going through CInt drops leading zeros, so "05" becomes "5". A non-numeric field 3
            ' would throw here.
            numalu = CStr(CInt(s(3)))
        Next

        Dim tid = New InovarDal.DALENSINOBASICO.Z_TipoIdentificacao(dadosAluno2.Id_TipoDocIdent)
        ' The type name is lower-cased so that a designation equal to "outro" can be matched
        ' exactly and left out of the sentence.
        Dim tip = tid.Designacao.ToLower()
        Dim prov = New InovarDal.DALMISI.Ao_Provincium(dadosAluno2.Fk_Provincia).Designacao
        Dim mun = New InovarDal.DALMISI.Ao_Municipio(dadosAluno2.Fk_Municipio).Designacao
        'aqui em funcao da ficha do aluno sempre
        Dim texto As String = nomeEE & ", " & parentescodesc & " do(a) aluno(a) " & dadosAluno2.Nome &
            ", portador(a) do documento de identificação " & If(tip = "outro", "", tip) & " com o número " & dadosAluno2.OutroDocIdent & ", nascido(a) em " & InovarMais.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(dadosAluno2.Nascimento) & ", na província de " & prov & ", município de " & mun
        ' The class sentence is added only when the enrolment record exists.
        If Not mat.IsNew Then
            texto += ", a frequentar o(a) " & turmas & ", da turma " & numeros
        End If

        texto += ", vem requerer o(s) seguinte(s) documento(s):"

        Dim f As New Relatorios.Alunos.AN23.Formula
        f.CargoDireccao = _report.MyApp.Escola.TipoOrgaoGestao
        f.Escola = _report.MyApp.Escola.NomeImpressao
        f.NumProcesso = CStr(dadosAluno2.NumeroProcesso)
        f.NumAluno = numalu
        f.Local = UtilsNewLayout.GetLocalidadeEscola()
        f.Naturalidade = DadosAluno.Naturalidade.NaturalidadePais
        f.Texto = texto
        ' This is True unless the guardian type is 9, so it is always True when the dialog
        ' supplied the relative.
        f.RecetorCarta_e_EE = tipoParentesco <> 9
        f.Data = Utils.ConstroiDataExtenso(Now, False)
        f.IDRelatorio = Me.ButtonText
        ' Requested documents are printed one per line.
        f.Documentos = String.Join(vbNewLine, listaDocs)
        ' CStr formats the date with the current culture's settings.
        f.DataPrevista = CStr(dataPrevista)
        f.Obs = observacoes
        Dim r As New Relatorios.Alunos.AN23.Relatorio()

        r.SetToReport(f)
        ' Word output gets a ".doc" extension, and every other type gets ".pdf", while tipoDoc
        ' itself is passed unchanged.
        Dim ext = ".pdf"
        If tipoDoc = [Shared].DownloadContentType.Word Then ext = ".doc"
        _pdf = MyBase.Publish(r, _send, tipoDoc, ext)
    End Sub
End Class


''' <summary>
''' Report button that builds a grade sheet for one enrolment and always publishes it as PDF.
''' </summary>
Public Class AO_25
    Inherits ButtonTelerik
    Implements IAmReportButton

    Dim _send As Boolean = True

    Dim _pdf As Byte()

    Dim _Tipo As [Shared].DownloadContentType

    Dim _Extensao As String
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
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
        btPrint_Click()
    End Sub
    Dim _HasObservacoes As Boolean

    Public Property HasObservacoes() As Boolean
        Get
            Return _HasObservacoes
        End Get
        Set(value As Boolean)
            _HasObservacoes = value
        End Set
    End Property
    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Nivel_4_EnsinoGeral}
        End Get
    End Property
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                d(item) = False
            Next

            d(ReportDataNeeded.Aluno) = True
            Return d
        End Get
    End Property
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO25")
        Me.ButtonToolTip = "Termo de matrícula e frequência"
        SetActionToPrintClick(AddressOf btPrint_Click)
    End Sub

    ''' <summary>
    ''' No dialog is shown, so a click prints immediately.
    ''' </summary>
    Public Overridable Sub btPrint_Click()
        Print()

    End Sub

    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession()
        If sh.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
            Return
        End If

        ImprimeMapa(sh.Report.FK_Matricula, sh.Report.FK_Aluno)
    End Sub
    ''' <summary>
    ''' Loads the enrolment, its class, the student and the guardian. Unlike AO_23, it fetches the
    ''' guardian without checking that the enrolment has one.
    ''' </summary>
    Private Sub ImprimeMapa(idMatricula As Integer, pkAluno As Integer)

        Me.Cursor = Cursors.WaitCursor

        Dim mservice As New MatriculaService()
        Dim uservice As New GLOBAL_.UtilService()
        Dim aservice As New GLOBAL_.AlunoService()
        Dim eservice As New GLOBAL_.EscolaService()

        Dim _report As New DTOReport

        Dim mat As New InovarDal.DALENSINOBASICO.Matricula(idMatricula)
        Dim turma As New InovarDal.DALENSINOBASICO.Turma(mat.Fk_Turma)

        Dim aluno As New InovarDal.DALIDENT.IdentAluno(pkAluno)

        Dim ee As DALDTOs.DTOEncEducacao = mservice.DaDadosEncarregadoEducacao(mat.Fk_EncarregadoEducacao)

        Dim disciplinas As New List(Of Relatorios.Alunos.AN25.Formula.Avaliacao)
        ' Evaluation data is fetched for the enrolment's student, the class's school year and the
        ' class.
        Dim alnAvlr As Angola.AlunoAvaliar = New AvaliacaoPorAluno().GetAluno(mat.Fk_Aluno, turma.AnoLectivo, mat.Fk_Turma)

        Dim somaNotas = 0.0
        Dim totalNotas = 0
        ' Builds one row per subject with grades as given, absences turned into text, and a
        ' negative flag for each grade checked against the class's year.
        For Each dsp In alnAvlr.Disciplinas
            disciplinas.Add(New Relatorios.Alunos.AN25.Formula.Avaliacao() With {
                            .Disciplina = dsp.Disciplina,
                            .CT1Notas = dsp.CT1,
                            .CT2Notas = dsp.CT2,
                            .CT3Notas = dsp.CT3,
                            .CT1Faltas = dsp.FI1.ToString,
                            .CT2Faltas = dsp.FI2.ToString,
                            .CT3Faltas = dsp.FI3.ToString,
                            .CAP = dsp.CAP3,
                            .CPE = dsp.CPE3,
                            .CF = dsp.CF3,
                            .CT1Negativa = GetENegativa(dsp.CT1, turma.Fk_Ano),
                            .CT2Negativa = GetENegativa(dsp.CT2, turma.Fk_Ano),
                            .CT3Negativa = GetENegativa(dsp.CT3, turma.Fk_Ano),
                            .CAPNegativa = GetENegativa(dsp.CAP3, turma.Fk_Ano),
                            .CPENegativa = GetENegativa(dsp.CPE3, turma.Fk_Ano),
                            .CFNegativa = GetENegativa(dsp.CF3, turma.Fk_Ano)})

            ' Only numeric final grades count toward the average, so blank or text grades change
            ' neither the sum nor the count.
            If IsNumeric(dsp.CF3) Then
                somaNotas += uservice.CDouble(dsp.CF3)
                totalNotas += 1
            End If
        Next

        ' The division runs before the zero check, and Double division by 0 yields NaN instead of
        ' throwing, which the next line then replaces with 0. For example, finals 12 and 13 give
        ' 12.5, which AwayFromZero rounds to 13.
        Dim media = Math.Round(somaNotas / totalNotas, 0, MidpointRounding.AwayFromZero)

        If totalNotas = 0 Then media = 0

        Dim frm As New Relatorios.Alunos.AN25.Formula

        frm.Ano = New InovarDal.DALIDENT.NomeAnoEscolar(turma.Fk_Ano).NomeAbreviadoParaTurma
        frm.AnoLetivo = AngolaHelper.GetRealAnoLetivo(turma.AnoLectivo)
        frm.Avaliacoes = disciplinas
        frm.Comuna = New InovarDal.DALMISI.Ao_Comuna(aluno.Fk_Comuna).Designacao
        frm.Data = Utils.ConstroiDataExtenso(Now, False)
        frm.DataNascimento = InovarMais.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(aluno.Nascimento)
        frm.EncarregadoEducacao = ee.Nome
        Dim legEstg = New List(Of String)
        legEstg.Add("CT - Classificação trimestral")
        legEstg.Add("CAP - Classificação da avaliação do professor")
        ' For level ids 74, 77 and 80, the third legend entry describes an exam instead of a
        ' school test. The same ids set the column header below.
        legEstg.Add(If(alnAvlr.NivelId.IsIn({74, 77, 80}), "CE - Classificação de exame", "CPE - Classificação da prova escolar"))
        legEstg.Add("CF - Classificação final")

        frm.Legenda = String.Join(", ", legEstg)
        frm.Local = ApplicationHelper.GetFromApplication().Escola.LocalidadeImpressao
        frm.Media = media.ToString
        ' An average of 0 prints "--", and any other value is written out in words.
        frm.MEdiaExtenso = If(media = 0, "--", New GLOBAL_.UtilService().PorExtenso2(CInt(media)))
        frm.Municipio = New InovarDal.DALMISI.Ao_Municipio(aluno.Fk_Municipio).Designacao
        frm.NomeAluno = aluno.Nome
        frm.NomeEscola = eservice.DaNomeEscolaPelaTurma(mat.Fk_Turma)
        frm.NomeMae = aluno.Mae
        frm.NomePai = aluno.Pai
        frm.Numero = mat.NumeroOrdemTurma.ToString
        ' The term number and observations are left blank on purpose.
        frm.NUMEROTERMO = ""
        frm.Observacoes = ""
        frm.Provincia = New InovarDal.DALMISI.Ao_Provincium(aluno.Fk_Provincia).Designacao
        ' The school's province is resolved through the class's school, not the student's record.
        frm.ProvinciaEscola = New InovarDal.DALMISI.Ao_Provincium(New InovarDal.DALIDENT.Escola(turma.Fk_Escola).Fk_Provincia).Designacao
        frm.ResidenciaEncarregadoEducacao = ee.Residencia
        frm.Turma = turma.Designacao
        frm.IDRelatorio = Me.ButtonText

        Dim cc = New Relatorios.Alunos.AN25.Constructor
        cc.ColunaCPE = If(alnAvlr.NivelId.IsIn({74, 77, 80}), "CE", "CPE")

        Dim rpt = New Relatorios.Alunos.AN25.Relatorio(cc)

        rpt.SetToReport(frm)
        ' The output type is fixed to PDF regardless of any dialog or caller.
        _pdf = MyBase.Publish(rpt, _send, [Shared].DownloadContentType.PDF, ".pdf")

    End Sub


    ''' <summary>
    ''' Returns False for non-numeric text. For years in the first list, a grade is negative when it
    ''' is strictly between 0 and 5, and for years in the second list when it is strictly between 0
    ''' and 10. Zero and any other year are never negative. For example, "4" in year 70 gives True,
    ''' "9" in year 70 gives False, "9" in year 76 gives True, and "0" gives False.
    ''' </summary>
    Private Function GetENegativa(val As String, idAno As Integer) As Boolean
        Dim dada As Boolean
        Dim _1Ciclo() As Integer = New Integer() {69, 70, 71, 72, 73, 74}
        Dim _2Ciclo() As Integer = New Integer() {75, 76, 77, 78, 79, 80}
        If IsNumeric(val) = False Then
            dada = False

        ElseIf _1Ciclo.Contains(idAno) AndAlso (CDbl(val) > 0 And CDbl(val) < 5) Then
            dada = True
        ElseIf _2Ciclo.Contains(idAno) AndAlso (CDbl(val) > 0 And CDbl(val) < 10) Then
            dada = True
        Else
            dada = False
        End If

        Return dada
    End Function
End Class
