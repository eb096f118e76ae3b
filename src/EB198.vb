' Exports enrolment and assessment data for all students to an Excel workbook, then logs which
' personal data categories were exposed. A click captures the user entity, caller IP and view
' name, clears the student list, and opens PrePrint with the level-separation option. StartPrint
' reads the school year and the two Excel options, then runs StartPrintAsync followed by
' FinishPrint on an ASyncTask. StartPrintAsync uses one of two export services depending on
' SemFormatacao, keeps the workbook bytes in _pdf and collects the students reported as consulted.
' FinishPrint publishes the bytes as .xlsx over the Bus and then writes the access log.
Imports InovarServices
Imports InovarMais.Core.Shared
Imports System.IO
Imports i9.ExcelManager
Imports MembershipRolesProfiles
Imports InovarMais.Core

Public Class EB198
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

#Region " MyOpcoes "

    ''' <summary>
    ''' Holds the values copied from the session and the PrePrint result before the async task
    ''' starts, so the background work only reads this object.
    ''' </summary>
    Private Class MyOpcoes

        Public Property AnoLetivo As Integer

        Public Property SepararPorNivelEnsino As Boolean

        Public Property SemFormatacao As Boolean

    End Class

#End Region

#Region " Private "

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Private _entUtilizador As RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Filled by whichever export service ran. It is reset on each click, so the log covers only
    ''' the latest export.
    ''' </summary>
    Private _alunos As List(Of IdsAlunoMatricula)

#End Region

#Region " Constructors "

    Public Sub New()

        'Printing button properties
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB198")
        ButtonToolTip = "Dados da matrícula e da avaliação dos alunos (exportação global para Excel)"
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

#End Region

#Region " Propriedades "

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, Me.ButtonText)
        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needs As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each x As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(x) = False
            Next
            Return needs
        End Get
    End Property

#End Region

    Private Sub Print()
        Dim session As SessionHelper = SessionHelper.GetFromSession
        Me._entUtilizador = RGPD_Helper.GetEntidadeUtilizador
        Me._ip = Web.Extensions.UI.General.GetCallerIP(Me)
        Me._vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        Me._alunos = New List(Of IdsAlunoMatricula)
        ' StartPrint runs only after the user confirms in PrePrint. The ExcelSepararPorNivelEnsino
        ' option supplies the two Excel flags that StartPrint reads.
        PrePrint.Open(AddressOf StartPrint, PrePrint.Opcao.ExcelSepararPorNivelEnsino)
    End Sub

    Private Sub StartPrint(dtoPre As PrePrintDTO)
        Dim session As SessionHelper = SessionHelper.GetFromSession
        Dim opcoes As New MyOpcoes With {.AnoLetivo = session.AnoLectivo.Inteiro,
                                           .SepararPorNivelEnsino = dtoPre.ExcelSepararPorNivelEnsino,
                                           .SemFormatacao = dtoPre.ExcelSemFormatacao
                                          }
        ' FinishPrint is scheduled after StartPrintAsync, so it can rely on _pdf and _alunos
        ' already being filled.
        Call New ASyncTask(900).Run(Sub() Me.StartPrintAsync(opcoes), Sub() FinishPrint(opcoes))
    End Sub

    Private Sub StartPrintAsync(opcoes As MyOpcoes)

        ' When SemFormatacao is true, the second service returns a Stream. Otherwise the first
        ' service returns a PrettyXLSX. In both cases the bytes are copied inside the Using block,
        ' before the source is disposed.
        If opcoes.SemFormatacao Then

            Dim serv As New InovarServices.ExportacaoMatriculasService2
            Using str As Stream = serv.ExportToExcel(opcoes.AnoLetivo, opcoes.SepararPorNivelEnsino, opcoes.SemFormatacao)
                Me._pdf = str.ToByteArray()
            End Using
            ' The consulted student keys are read only after ExportToExcel has returned, from the
            ' same service instance.
            Me._alunos.AddRange(serv.DaPksAlunosConsultados)

        Else

            Dim serv As New InovarServices.ExportacaoMatriculasService
            Using excel As PrettyXLSX = serv.ExportToExcel(opcoes.AnoLetivo, opcoes.SepararPorNivelEnsino, opcoes.SemFormatacao)
                Me._pdf = excel.AsByteArray()
            End Using
            Me._alunos.AddRange(serv.DaPksAlunosConsultados)

        End If

    End Sub

    Private Sub FinishPrint(opcoes As MyOpcoes)

        ' The extension and content type are always xlsx, whichever branch produced the bytes. The
        ' file is named after NomeReduzidoRelatorio and tied to this button's SessionId.
        Bus.Publish(New EnsinoBasico.Msg.ImprimeRelatorio(MyBase.SessionId, Me._pdf, Me.NomeReduzidoRelatorio, ".xlsx", DownloadContentType.xlsx))

        ' The log is written only after the workbook has been published.
        SaveRGPDLog(Me._alunos)

    End Sub

    Private Sub SaveRGPDLog(idAlunoIdMatricula As List(Of IdsAlunoMatricula))
        ' When no students were consulted, no log is written. Otherwise the field labels are
        ' grouped by RGPD entity type: personal data, NEE, and address plus contacts.
        If idAlunoIdMatricula.HasItems Then
            Dim lstFksProfParaLog As New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
            '        Data de Nascimento e Documento de identificação, NIF
            lstFksProfParaLog(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Dados_Pessoais) = {
                "Data nascimento", "Doc. Ident", "NIF"
            }.ToList
            '        NEE
            lstFksProfParaLog(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Dados_NEE) = {"NEE"}.ToList
            '        Morada e Contactos
            lstFksProfParaLog(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Contactos) = {"Morada", "Contactos"}.ToList
            ' Logs the student and enrolment pairs together with the category dictionary, the
            ' caller IP, the application name "InovarAlunos", the view and the user entity.
            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(idAlunoIdMatricula, True, True, False, False, True, True, Me._ip, "InovarAlunos", Me._vista, Me._entUtilizador, lstFksProfParaLog)
        End If
    End Sub

End Class
