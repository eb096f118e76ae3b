' Prints the professional support lesson summary report for every teacher of the school, one page
' per teacher and discipline, collected into a single PDF. School ID and professional school year
' are captured into a Dados object when the button is built. Print asks for a date range, and
' DatasEscolhidas stores it in that object and starts an ASyncTask. JoinPages runs as the task's
' work, walking teachers and their disciplines and calling ImprimeMapa055, which adds a page with
' AddPage whenever rows exist. PrintIt runs afterwards and publishes the accumulated pages into
' _pdf.
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.Extensoes
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions
Imports Gizmox.WebGUI.Forms

Partial Public Class EB055Pa
    Implements IAmReportButton

    Sub New() 
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB055Pa")
        ButtonToolTip = "Sumários de Aulas de Apoio (Profisisonal) (Todos os professores)"

        ' Values are read once here, so the year used is the session's year at construction;
        ' JoinPages reads only this object, never the session.
        _dados = New Dados With {
            .EscolaId = ApplicationHelper.GetFromApplication.Escola.ID,
            .AnoLetivo = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro,
            .AnoLetivoTexto = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto
        }

        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "PRIVATE Variables"
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _dados As Dados
#End Region

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property


    ''' <summary>
    ''' Every entry is False: the report covers all teachers, so nothing has to be selected first.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each l As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(l) = False
            Next

            Return r
        End Get
    End Property

    'Profissional
    Private Sub Print()
        ' PrePrint calls DatasEscolhidas with the chosen start and end dates; no format is taken
        ' from it, since PrintIt always publishes PDF.
        PrePrint.Open(New Action(Of PrePrintDTO)(AddressOf DatasEscolhidas), PrePrint.Opcao.DataInicio_DataTermo)
    End Sub

    Private Sub DatasEscolhidas(prePrint As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        _dados.DataInicio = prePrint.DataInicio
        _dados.DataTermo = prePrint.DataTermo
        Dim sT = New ASyncTask(300, "")
        ' JoinPages receives _dados as its Object parameter and PrintIt is the follow-up, so
        ' publishing comes after every page has been added.
        sT.Run(AddressOf JoinPages, _dados, AddressOf PrintIt)
    End Sub

    Private Sub JoinPages(param As Object)
        Dim dadosParam As Dados = DirectCast(param, Dados)
        ' Teachers are processed in name order, which fixes the page order of the final document;
        ' within a teacher, disciplines keep the order the apoio service returns.
        Dim lp As List(Of InovarServices.DALDTOs.DTOProfessores) = New InovarServices.EnsinoBasico.ProfessorService().DaListaProfessores(dadosParam.EscolaId).OrderBy(Function(x) x.Nome).ToList()
        Dim AnoLetivo As Integer = dadosParam.AnoLetivo
        Dim [aS] As New ApoiosService
        For Each Prof As InovarServices.DALDTOs.DTOProfessores In lp
            Dim ListaDisciplinas As List(Of InovarServices.DALDTOs.DTODisciplinaAnoApoioIndividual) = [aS].DaListaDisciplinasAulasApoioIndividuaisProfessor(Prof.PK_Professor, AnoLetivo)
            Dim l = New List(Of InovarServices.DALDTOs.DTODisciplinaAnoApoioIndividual)
            Dim lPRO As InovarServices.DALDTOs.DTODisciplinaAnoApoioIndividual
            For Each DTO As InovarServices.DALDTOs.DTODisciplinaAnoApoioIndividual In ListaDisciplinas
                ' Each discipline is copied with its ID, name, group and course and marked
                ' Profissional; the loop below reads only ID, name and group.
                lPRO = New InovarServices.DALDTOs.DTODisciplinaAnoApoioIndividual(DTO.idDisciplina, DTO.disciplina, DTO.grupo, DTO.idCurso)
                lPRO.ModalidadeEnsino = InovarServices.ModalidadeDeEnsino.Profissional
                l.Add(lPRO)
            Next

            For Each DTO As InovarServices.DALDTOs.DTODisciplinaAnoApoioIndividual In l
                Dim idDisciplina As Integer = DTO.idDisciplina
                Dim disciplina As String = DTO.disciplina
                Dim Grupo As String = DTO.grupo

                ' Dates and year text come from the Dados parameter rather than the session.
                ImprimeMapa055(Prof.PK_Professor, idDisciplina, Grupo, disciplina, dadosParam.DataInicio, dadosParam.DataTermo, dadosParam.AnoLetivoTexto)
            Next


        Next
    End Sub

    Private Sub PrintIt()
        Dim formato = InovarMais.Core.Shared.DownloadContentType.PDF

        ' Publishes every page added by ImprimeMapa055 as one PDF, with send taken from _send.
        _pdf = Me.PublishWithFileName(_send, formato, ".pdf", Me.NomeReduzidoRelatorio, False)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ImprimeMapa055(IDProfessor As Integer, IDDisc As Integer, Grupo As String, NomeDisciplina As String, DataDe As Date, DataAte As Date, AnoLetivoTexto As String)
        ' Set for each teacher and discipline; the default cursor returns on an empty result here,
        ' otherwise in PrintIt.
        Me.Cursor = Cursors.WaitCursor

        Dim DL As New List(Of DTO_EB055)
        Using Dados As DataTable = _
        New InovarServices.EnsinoBasico.ImpressoesServiceNovoLayout().ImprimirMapa055_Profissional(IDProfessor, IDDisc, Grupo, NomeDisciplina, DataDe, DataAte)

            For Each dtr As DataRow In Dados.Rows
                DL.Add(New DTO_EB055(dtr))
            Next
        End Using

        ' An empty result is skipped without a warning, so that teacher and discipline simply add
        ' no page.
        If DL.Count = 0 Then
            Me.Cursor = Cursors.Default
            Return
        End If

        Dim _Construtor = New Relatorios.Alunos.EB055.Construtor()
        ' The year text is the one captured in the constructor, handed in as a parameter.
        _Construtor.AnoLetivo = AnoLetivoTexto
        _Construtor.IDRelatorio = Me.NomeReduzidoRelatorio
        Dim Mapa055 As New Relatorios.Alunos.EB055(_Construtor)

        ' Same ordering as the page content needs: by day, then by summary number, e.g. day 2
        ' summary 20 before day 3 summary 12.
        For Each m In DL.OrderBy(Function(x) x.Dia).ThenBy(Function(x) x.NumSumario)
            ' The group is appended only when the discipline has no parenthesis: "Física" with
            ' group "B" becomes "Física (B)", "Física (C)" is kept.
            Mapa055.AddSource(New Relatorios.Alunos.EB055.Formula() With {
                         .Data = m.Dia.To_ddmmyyyy_ZeroPadded,
                         .Docente = m.Docente,
                         .NumSumario = m.NumSumario,
                         .Tempo = m.Tempo,
                         .TextoSumario = m.TextoSumario,
                         .Disciplina = If(m.Disciplina.Contains("("), m.Disciplina, m.Disciplina & " (" & Grupo & ")"),
                         .FaltasAlunos = m.FaltasAlunos})
        Next

        Mapa055.SetToReport()

        ' Adds this map as one page of the pending document instead of publishing it; PrintIt
        ' publishes all pages together.
        AddPage(Mapa055, InovarMais.Core.Shared.DownloadContentType.PDF, False)
    End Sub

#Region "ClassesDTO"
    ''' <summary>
    ''' Carries school, year and date range into JoinPages through the ASyncTask parameter.
    ''' </summary>
    Private Class Dados
        Public Property DataInicio As Date
        Public Property DataTermo As Date
        Public Property EscolaId As Integer
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
    End Class
#End Region


    ''' <summary>
    ''' Read-only copy of one service row; Dia is the Data column passed through
    ''' To_yyyymmdd_ZeroPadded and is the main sort key.
    ''' </summary>
    Private Class DTO_EB055
        Sub New(dtr As DataRow)
            _Disciplina = dtr("Disciplina")
            _Dia = CDate(dtr("Data")).To_yyyymmdd_ZeroPadded
            _Docente = CStr(dtr("Docente"))
            _NumSumario = CInt(dtr("NumSumario"))
            _Tempo = CStr(dtr("Tempo"))
            _TextoSumario = CStr(dtr("TextoSumario"))
            _FaltasAlunos = CStr(dtr("FaltasAlunos"))
        End Sub
        Public ReadOnly Property Disciplina As String
            Get
                Return _Disciplina
            End Get
        End Property
        Public ReadOnly Property Dia As Date
            Get
                Return _Dia
            End Get
        End Property
        Public ReadOnly Property Docente As String
            Get
                Return _Docente
            End Get
        End Property
        Public ReadOnly Property NumSumario As Integer
            Get
                Return _NumSumario
            End Get
        End Property
        Public ReadOnly Property Tempo As String
            Get
                Return _Tempo
            End Get
        End Property
        Public ReadOnly Property TextoSumario As String
            Get
                Return _TextoSumario
            End Get
        End Property
        Public ReadOnly Property FaltasAlunos As String
            Get
                Return _FaltasAlunos
            End Get
        End Property
        Dim _Disciplina As String
        Dim _Dia As Date
        Dim _Docente As String
        Dim _NumSumario As Integer
        Dim _Tempo As String
        Dim _TextoSumario As String
        Dim _FaltasAlunos As String
    End Class
End Class
