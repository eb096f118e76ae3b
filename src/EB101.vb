' Prints a "Termo" report for one student or for every student of a class, with one page per
' student. Print goes straight to the single-student path when the button was built from the
' student screen. Otherwise it opens a pre-print dialog, and the user's choice routes to ImprimeUm
' or ImprimeTodos. Both paths end in the shared Imprime, which fetches the student rows, renders
' each one through Gera and publishes all pages at once into _pdf. The year list in
' _AnosAVerificar is used three times: for the eligibility check, for the single-student query and
' for the per-row filter in BadDataOn.
Imports Gizmox.WebGUI.Forms
Imports Relatorios.Alunos
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Dates

Public Class EB101
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New(fromAlunos As Boolean)
        _fromAlunos = fromAlunos
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB101")
        ButtonToolTip = "Termo"
        ' Year ids a student must have an enrolment in. The same list limits the last-year lookup,
        ' the single-student data query and the rows Gera renders. The 8, 10 and 13 here are the
        ' ids that Gera's not*Ano flags compare against.
        _AnosAVerificar = {8, 10, 13, 24, 25, 26, 32, 33, 34, 35, 46}.ToList

        SetActionToPrintClick(AddressOf Print)

    End Sub
    ''' <summary>
    ''' Defaults to True for a plain button click; Print(send) overwrites it before printing, and
    ''' the value is passed to PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Fixed at construction. When True, Print skips the pre-print dialog and prints only the
    ''' session's selected student with default options from a new PrePrintDTO.
    ''' </summary>
    Private _fromAlunos As Boolean

    Private _AnosAVerificar As List(Of Integer)

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CursoProfissional, NivelEnsino.EnsinoRegular, NivelEnsino.EnsinoBasico, NivelEnsino.CursoEFADual, NivelEnsino.CursoProfissionalDeFormacao, NivelEnsino.CursosVocacionais}
        End Get
    End Property
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts as False, and then only Aluno is switched on, so
            ' callers know this report needs a selected student.
            Dim l = New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Dim enumerator = [Enum].GetValues(GetType(ReportDataNeeded)).GetEnumerator
            While enumerator.MoveNext
                Dim item = enumerator.Current
                l(item) = False
            End While
            l(ReportDataNeeded.Aluno) = True
            Return l
        End Get
    End Property
    Private Sub Print()
        If _fromAlunos Then
            ImprimeUm(New PrePrintDTO)
            Return
        End If
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        If data.TodosAlunos Then
            ImprimeTodos(data)
        Else
            ImprimeUm(data)
        End If
    End Sub

    Private Sub ImprimeUm(conf As PrePrintDTO)
        Dim args = SessionHelper.GetFromSession()
        ' A zero FK_Aluno means no student is selected in the session.
        If args.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If
        ' Returns 0 when the student has no enrolment in any listed year, which rejects the
        ' student before any rendering.
        Dim ultimoAno = New MatriculaService().GetUltimoAnoLectivoMatriculadoPorAnos(args.Report.FK_Aluno, _AnosAVerificar)
        If ultimoAno = 0 Then
            MyMsg.W($"Este aluno não reúne as condições necessárias.")
            Return
        End If
        ' A matching enrolment-and-class record for that year is also required; here the result is
        ' only tested for Nothing.
        Dim matTurma = New MatriculasNovoLayoutService().DaMatriculaETurma(args.Report.FK_Aluno, ultimoAno, False)
        If IsNothing(matTurma) Then
            MyMsg.W($"Este aluno não reúne as condições necessárias.")
            Return
        End If
        ' Passing pkTurma 0 makes DaAlunos take its single-student branch.
        Imprime(args.Report.FK_Aluno, 0, conf)
    End Sub

    Private Sub ImprimeTodos(conf As PrePrintDTO)
        Dim args = SessionHelper.GetFromSession()
        If args.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        ' pkAluno is 0 here; DaAlunos uses the class because FK_Turma is positive.
        Imprime(0, args.Report.FK_Turma, conf)
    End Sub
    Private Sub Imprime(pkAluno As Integer, pkTurma As Integer, conf As PrePrintDTO)
        For Each al In DaAlunos(pkAluno, pkTurma)
            Gera(al, conf)
        Next
        ' Publishing runs once, after every Gera call has added its page, so _pdf holds all
        ' students together.
        _pdf = PublishWithFileName(_send, conf, NomeReduzidoRelatorio)
    End Sub

    Private Function DaAlunos(pkAluno As Integer, pkTurma As Integer) As List(Of DTOEB101Helper)
        Dim s = New ImpressoesServiceNovoLayout
        Dim a As List(Of DTOEB101Helper)
        ' A positive class id wins. Otherwise a one-element list is built from the single
        ' student's row, queried with the same year list.
        If pkTurma > 0 Then
            a = s.DaDadosAlunosEB101(pkTurma)
        Else
            a = {s.DaDadosAlunoEB101(pkAluno, _AnosAVerificar)}.ToList
        End If
        Return a
    End Function

    ''' <summary>
    ''' Returns True, meaning skip, for any year id outside _AnosAVerificar. For example, 13 is kept
    ''' and 9 is skipped.
    ''' </summary>
    Private Function BadDataOn(fkAno As Integer, transita As Boolean) As Boolean
        Return If(_AnosAVerificar.Contains(fkAno), False, True)
    End Function

    Private Sub Gera(dto As DTOEB101Helper, conf As PrePrintDTO)

        ' A class list can include students in other years; those rows add no page.
        If BadDataOn(dto.FK_Ano, dto.Transita) Then Return
        Dim s = New TurmaServiceNovoLayout
        Dim p = s.VerificaNivelPeloAno(dto.FK_Ano)(NivelEnsino.EnsinoBasico)

        Dim serviceGeo = New InovarServices.GLOBAL_.UtilService
        Dim mat = New Matricula(dto.PK_Matricula)
        ' For PIEF students the year is replaced by the PIEF level before the not*Ano flags are
        ' computed below, so the flags follow that level.
        If mat.AlunoPIEF Then
            dto.FK_Ano = mat.NivelPIEF
        End If
        Dim al = New IdentAluno(dto.FK_Aluno)
        Dim naturalidade = serviceGeo.DaCodFreguesia(al.Id_Naturalidade)
        ' The first four characters of the parish code find the municipality id, and the full code
        ' finds the parish id.
        Dim codConc = Mid(naturalidade, 1, 4)
        Dim codFreg = Mid(naturalidade, 1, 2)
        Dim pkconc = serviceGeo.DaIDConcelho(codConc)
        Dim pkfregueiasrecebidas = serviceGeo.DaIDFreguesia(naturalidade)
        Dim c = New InovarDal.DALMISI.Concelhos_Misi(pkconc)
        Dim f = New InovarDal.DALMISI.Freguesias_Misi(pkfregueiasrecebidas)

        Dim app = ApplicationHelper.GetFromApplication
        Using dt = New ImpressoesService().ImprimeMapa101(dto.PK_Matricula, app.Escola.Acores, app.Escola.ID)
            Using r = New Relatorios.Alunos.EB101.Relatorio("EB101")
                Dim MencaoAnual = ""
                Dim Observacoes = ""
                ' If the map query returns no rows, the mention and observations stay as empty
                ' strings while the grades list is still built from the empty table.
                If dt.Rows.Count > 0 Then
                    MencaoAnual = dt.Rows(0)("Mencao")
                    Observacoes = dt.Rows(0)("Observacoes")
                End If
                Dim disciplinas = dt.ToTypedList(Of Relatorios.Alunos.EB101.Formula.classificacao)
                ' AnoLetivo is written as start/start+1, so 2020 becomes "2020/2021". Each not*Ano
                ' flag is False only for its own id; for example, FK_Ano 10 gives notSextoAno
                ' False and the other two flags True.
                Dim f1 As Relatorios.Alunos.EB101.Formula = New Relatorios.Alunos.EB101.Formula() With {
                    .AnoLetivo = $"{dto.AnoLectivo}/{dto.AnoLectivo + 1}",
                    .Concelho = c.Concelho,
                    .DataNascimento = al.Nascimento.To_ddmmyyyy_ZeroPadded,
                    .Freguesia = f.Freguesia,
                    .Mensao = MencaoAnual,
                    .NomeAluno = al.Nome,
                    .NomeMae = al.Mae,
                    .NomePai = al.Pai,
                    .notNonoAno = dto.FK_Ano <> 13,
                    .notQuartoAno = dto.FK_Ano <> 8,
                    .notSextoAno = dto.FK_Ano <> 10,
                    .NumProcesso = CStr(al.NumeroProcesso),
                    .Observacoes = Observacoes,
                    .SuprimirObservacoes = False,
                    .Classificacoes = disciplinas
                }
                r.SetToReport(f1)
                ' The page is added to the pending document before r and dt are disposed; the
                ' final publish happens later in Imprime.
                AddPage(r, conf.Formato, False)
            End Using
        End Using
    End Sub
End Class
