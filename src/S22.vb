' Builds the official biographical record for secondary-school students as a report button, for
' one student, the selected enrolments or a whole class. A click publishes a message and opens a
' pre-print options dialog. The dialog calls StartPrinting, which checks the selection and walks
' the students. For each student it builds either a blank or a filled record, adds identification
' and guardian data, and appends a page. It then publishes the document and logs which sensitive
' fields were shown. PreencheIdent adds each student's ids to _idAlunoIdMatricula, and SaveRGPDLog
' reads that list once generation ends.
Imports InovarServices
Imports InovarServices.Enums
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions.UI
Imports Gizmox.WebGUI.Forms

Public Class S22
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Public Sub New()
        MyBase.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S22")
        MyBase.ButtonToolTip = "Registo biográfico do secundário (modelo oficial)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "PREPRINT"

    Private _fromMatriculas As Boolean
    Private _send As Boolean = True
    Private _pdf As Byte()

    ''' <summary>
    ''' Every report data key starts as False so callers see the full key set, and only the student
    ''' selection is marked as required.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim chaves As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                chaves(CType(val, ReportDataNeeded)) = False
            Next

            chaves(ReportDataNeeded.Aluno) = True

            Return chaves
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.secundario}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return MyBase.ButtonText
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag that StartPrinting passes to PublishWithFileName, which then resets it to
    ''' True so a later click from the button publishes normally.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        ' The dialog lists only these options, and the PrePrintDTO it hands to StartPrinting
        ' carries the choices that drive blank or filled output, observations, photo, external
        ' exams and format.
        PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.RegistoEmBranco,
                      PrePrint.Opcao.ComObservacoesMatricula, PrePrint.Opcao.ComFoto, PrePrint.Opcao.IncluirExamesExternos, PrePrint.Opcao.PDF_Excel)
    End Sub


    ''' <summary>
    ''' A single instance per run carries the chosen options, and PK_Aluno is overwritten for each
    ''' student before GerarMapa is called.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Property PK_Aluno As Integer

        Public Property Config As PrePrintDTO
        Public Property FinalStream() As List(Of IO.Stream)
    End Class

    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private _idAlunoIdMatricula As List(Of IdsAlunoMatricula)
#End Region

    Private Sub StartPrinting(data As PrePrintDTO)
        Dim myData As New MyData() With {
            .Config = data,
            .PK_Aluno = SessionHelper.GetFromSession().Report.FK_Aluno
        }

        ' A single-student run needs a selected student, and a whole-class run needs a selected
        ' class; either failure warns and generates nothing.
        If Not myData.Config.TodosAlunos AndAlso myData.PK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If


        If myData.Config.TodosAlunos AndAlso myData.MySession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If


        ' User entity, caller IP and view name are captured before generation because SaveRGPDLog
        ' needs them after the pages are built.
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' Reset on each run so the log covers only the students printed now.
        _idAlunoIdMatricula = New List(Of IdsAlunoMatricula)

        PrintAsASync(myData)

        ' The bytes are kept and exposed through PDF, and the log is written only after
        ' publishing.
        _pdf = PublishWithFileName(_send, myData.Config.Formato, myData.Config.Extensao, NomeReduzidoRelatorio, False)
        _send = True
        SaveRGPDLog(_idAlunoIdMatricula, data.ComFoto)

        Return

    End Sub


    Private Sub PrintAsASync(data As MyData)

        ' Whole-class mode prints every student the class service returns, so a class with no
        ' students produces no pages and no log entry.
        If data.Config.TodosAlunos Then
            Dim TS As New TurmaService

            For Each a In TS.DaListaAlunosTurma(data.MySession.Report.FK_Turma)
                data.PK_Aluno = a.FK_Aluno
                GerarMapa(data)
            Next
        Else
            With data.MySession.Report.Matriculas
                ' With no enrolments selected, the current student is stored under key 0 so the
                ' loop below still prints that student; entries with a value of zero or less are
                ' skipped.
                If .Count = 0 Then .Item(0) = data.PK_Aluno

                For Each item In .Where(Function(x) x.Value > 0)
                    data.PK_Aluno = item.Value
                    GerarMapa(data)
                Next

            End With
        End If

    End Sub

    Private Function PreencheIdent(idAluno As Integer, item As Relatorios.Alunos.S22.Formula, comFoto As Boolean) As Relatorios.Alunos.S22.Formula

        Dim ident As New InovarDal.DALIDENT.IdentAluno(idAluno)
        Dim US As New InovarServices.GLOBAL_.UtilService

        US.DaTipoIdentificacao(False)

        Dim docid As String = String.Empty

        ' Document number precedence is other document, then BI, then cédula, then passport, and
        ' it stays empty if none is set. When another document exists with type 0, the type is set
        ' to Outro.
        If ident.OutroDocIdent IsNot DBNull.Value Then
            If ident.Id_TipoDocIdent = 0 Then
                ident.Id_TipoDocIdent = InovarDal.DALIDENT.IdentExtra.TipoDocIdent.Outro
            End If

            docid = ident.OutroDocIdent
        ElseIf ident.BiHasValue Then
            docid = ident.Bi
        ElseIf ident.Cedula IsNot DBNull.Value Then
            docid = ident.Cedula
        ElseIf ident.Passaporte IsNot DBNull.Value Then
            docid = ident.Passaporte
        End If

        With item

            .Nome = ident.Nome
            .Num_Processo = ident.NumeroProcesso

            .Pai_Aluno = ident.Pai
            .Mae_Aluno = ident.Mae

            .DataNascimento = If(ident.NascimentoHasValue, ident.Nascimento.To_ddmmyyyy_ZeroPadded, String.Empty)

            ' A missing birthplace id falls back to 0, and the concelho code is taken as the first
            ' four characters of the freguesia code, so "123456" gives "1234".
            Dim COdFreg As String = US.DaCodFreguesia(US.TryGetValue(Of Integer)(ident.Id_Naturalidade, 0))
            Dim COdConc As String = Mid$(COdFreg, 1, 4)

            Dim fregConc As InovarDal.DALMISI.Freguesias_Misi = US.DaFreguesia(COdFreg)
            Dim conc As InovarDal.DALMISI.Concelhos_Misi = US.DaConcelho(COdConc)

            If comFoto Then
                ' The photo is loaded only when requested, which also decides whether the log
                ' lists the student photo.
                Dim Img As InovarDal.DALIMAGENS.Imagem = New InovarDal.DALIMAGENS.Imagem(InovarDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, idAluno)

                .Foto = InovarServices.Extensions.TryResizeImage(Img.ImagemX, 200)
            End If

            .Freguesia = fregConc.Freguesia
            .Concelho = conc.Concelho

            .DataBI = If(ident.Data_BiHasValue, ident.Data_Bi.To_ddmmyyyy_ZeroPadded, String.Empty)
            .NumBI = docid
            .ArqIdent = ""

            'ENCARREGADO DE EDUCAÇÃO
            Dim mSv As New InovarServices.EnsinoBasico.MatriculaService
            ' The guardian is looked up for the secondary level, and its address and contacts fill
            ' the form and are logged as guardian data.
            Dim EncEduc As DTOEncEducacao = mSv.DaMaxEncarregadoEducacao(ident.Pk_IdentAluno, NivelEnsino.secundario)

            .EncEduc = EncEduc.Nome
            .Morada = EncEduc.Residencia
            ' Postcode is CP4 and CP3 joined by a hyphen, so empty parts still print the hyphen.
            ' Mobile is preferred, and the landline is used only when the mobile is null or empty.
            .CodigoPostal = EncEduc.CP4 & "-" & EncEduc.CP3
            .Telefone = If(String.IsNullOrEmpty(EncEduc.Telemovel), EncEduc.Telefone, EncEduc.Telemovel)

            ' The enrolment id is 0 here. The last flag marks a guardian who is the student, and
            ' SaveRGPDLog reads it through IsEncEduProprio.
            _idAlunoIdMatricula.Add(
                New IdsAlunoMatricula(ident.Pk_IdentAluno, 0, EncEduc.PK_EncarregadoEducacao, EncEduc.Tipo = Enums.TipoEncarregadoEducacao.Proprio))
        End With

        Return item
    End Function

    Private Sub GerarMapa(data As MyData)
        ' RegistoEmBranco selects the empty template, but identification data is still filled in
        ' for the current student.
        If data.Config.RegistoEmBranco Then
            GerarMapa_SemDados(data)
        Else
            GerarMapa_Completo(data)
        End If

    End Sub

    Private Sub GerarMapa_SemDados(data As MyData)
        Dim IBS As New InovarServices.EnsinoSecundario.ImpressaoRegistoBiograficoService
        Dim DataP As DataTable = IBS.RegistoBioSecundarioVazio(False, Nothing)
        Dim lista As List(Of Relatorios.Alunos.S22.Formula) = DataP.ToTypedList(Of Relatorios.Alunos.S22.Formula)()
        Dim listaDados As List(Of Relatorios.Alunos.S22.Formula.Dados) = DataP.ToTypedList(Of Relatorios.Alunos.S22.Formula.Dados)()

        If lista.Any Then

            ' Only the first row becomes the record header, while every row of the same table
            ' becomes a Dados line.
            Dim info As Relatorios.Alunos.S22.Formula = lista.FirstOrDefault
            info.IsSemDados = True

            info = PreencheIdent(data.PK_Aluno, info, data.Config.ComFoto)

            Dim listaTra As New List(Of Relatorios.Alunos.S22.Formula.Transferencia)
            ' The blank form gets one transfer entry made of spaces so that an empty transfer line
            ' is printed.
            Dim trans As New Relatorios.Alunos.S22.Formula.Transferencia With {
                .Processo = "                             ",
                .Para = " "
            }
            listaTra.Add(trans)


            info.Transferencias = listaTra
            info.Dados_ = listaDados

            Imprime(info, data)


        End If

    End Sub

    Private Sub GerarMapa_Completo(data As MyData)
        Dim resultObservacoes As New List(Of String)
        Dim IBS As New InovarServices.EnsinoSecundario.ImpressaoRegistoBiograficoService
        Dim observacoes As New List(Of String)
        ' The service can add entries to observacoes, and they are appended to the record below.
        Dim DataP As DataTable = IBS.RegistoBioSecundario(data.PK_Aluno, 12, False, data.Config.IncluirExamesExternos, Nothing, observacoes)

        Dim lista As List(Of Relatorios.Alunos.S22.Formula) = DataP.ToTypedList(Of Relatorios.Alunos.S22.Formula)()
        Dim listaDados As List(Of Relatorios.Alunos.S22.Formula.Dados) = DataP.ToTypedList(Of Relatorios.Alunos.S22.Formula.Dados)()

        If lista.Any Then

            Dim info As Relatorios.Alunos.S22.Formula = lista.FirstOrDefault
            info.IsSemDados = False

            info = PreencheIdent(data.PK_Aluno, info, data.Config.ComFoto)
            Dim ms As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService

            If data.Config.ComObservacoesMatricula Then

                Dim ids As List(Of Integer) = DaIdsMatricula(DataP)

                info.Observacoes = ms.DaObservacoesMatricula(ids)

            End If

            If observacoes.Any Then
                ' Enrolment observations come first and service observations follow, all separated
                ' by "; ", so "A" plus ["B","C"] gives "A; B; C".
                If Not String.IsNullOrEmpty(info.Observacoes) Then info.Observacoes += "; "
                info.Observacoes += String.Join("; ", observacoes)
            End If

            Dim listaTra As New List(Of Relatorios.Alunos.S22.Formula.Transferencia)
            Dim ultimaMatricula As DTOMatriculaMovida = ms.DaSituacaoAlunoSeTransferido(data.PK_Aluno, data.MySession.AnoLectivo.Inteiro)

            ' A transfer line is added only when the service reports a transferred enrolment id
            ' other than 0; otherwise the transfer list stays empty.
            If ultimaMatricula.PK_MatriculaTransferida <> 0 Then
                Dim trans As New Relatorios.Alunos.S22.Formula.Transferencia
                trans.Para = ultimaMatricula.NomeEscola
                trans.Data = Utils.CDateToStr(ultimaMatricula.DataSituacao, "__-__-____")
                listaTra.Add(trans)
            End If

            info.Transferencias = listaTra
            info.Dados_ = listaDados
            Imprime(info, data)
        End If

    End Sub

    ''' <summary>
    ''' Each record becomes one page added to the document being built, and the report object is
    ''' disposed once its page is added.
    ''' </summary>
    Private Sub Imprime(dados As Relatorios.Alunos.S22.Formula, data As MyData)

        If dados IsNot Nothing Then
            Using rel As New Relatorios.Alunos.S22.Relatorio("S22")
                rel.SetToReport(dados)
                AddPage(rel, data.Config.Formato, False)
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Collects the distinct ids from the columns PK_Matricula1 to PK_Matricula12 that exist in
    ''' the table. Missing columns are skipped, and a null table gives an empty list.
    ''' </summary>
    Private Function DaIdsMatricula(dt As DataTable) As List(Of Integer)
        Dim result As New List(Of Integer)

        If dt IsNot Nothing Then
            ' Each column is deduplicated separately, so an id found in two columns appears twice
            ' in the result.
            For i As Integer = 1 To 12
                If dt.Columns.Contains("PK_Matricula" & i) Then
                    result.AddRange(dt.Distinct(Of Integer)("PK_Matricula" & i))
                End If
            Next
        End If

        Return result
    End Function

    Private Sub SaveRGPDLog(idAlunoIdMatricula As List(Of IdsAlunoMatricula), comFoto As Boolean)
        ' Nothing is logged when no student was processed, for example an empty class.
        If idAlunoIdMatricula.HasItems Then
            Dim dadosSensiveisGerado As New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
            ' Birth date and identity document are always listed for the student, and the photo
            ' only when it was included.
            dadosSensiveisGerado(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno) = {"Data nascimento", "Doc. Ident"}.ToList
            If comFoto Then
                dadosSensiveisGerado(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno).Add("Foto do aluno")
            End If

            dadosSensiveisGerado(InovarServices.RGPD_Helper.TipoEntidadeRGPD.EncarregadoEducacao) = {"Morada", "Contactos"}.ToList

            ' No Utilizador key is ever added, so that argument is always False. The guardian key
            ' is always present, so its argument is always True.
            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(idAlunoIdMatricula,
                                            True,
                                            dadosSensiveisGerado.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Utilizador),
                                            False,
                                            False,
                                            dadosSensiveisGerado.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.EncarregadoEducacao),
                                            idAlunoIdMatricula.Any(Function(x) x.IsEncEduProprio),
                                            _ip,
                                            "InovarAlunos",
                                            _vista,
                                            _entUtilizador,
                                            dadosSensiveisGerado)
        End If
    End Sub
End Class
