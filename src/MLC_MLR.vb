' Defines two report buttons that turn a list of candidate applications into a printable list for
' one school grouping. MLR produces the list of class-reducing candidates, and MLC produces the
' general candidate list with a late-application column. Both follow the same chain: Print(send)
' stores the flag, and the private Print checks that there are candidates and opens the format
' picker. StartPrint then records the format and extension and runs Imprime in an ASyncTask.
' Imprime builds one formula row per application line in the grouping, adds the page and publishes
' it into _pdf. Final raises PodesImprimir once the task ends.
Imports Telerik.Reporting
Imports InovarAlunos.Relatorios.Crystal
Imports InovarDal
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Matriculas
Imports InovarSisoDal
Imports InovarServices
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarSisoDal.CentralCandidaturas

''' <summary>
''' Lista de redutores
''' </summary>
''' <remarks></remarks>
Public Class MLR : Inherits ButtonTelerik : Implements IAmReportButton

    ''' <summary>
    ''' Raised from Final after the asynchronous Imprime completes, so listeners know that PDF now
    ''' holds the result.
    ''' </summary>
    Public Event PodesImprimir()

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Set only by the constructor. Imprime reads it together with codigoAgrupamento and ano.
    ''' </summary>
    Private candidatos As List(Of CandidaturaCab)
    Private codigoAgrupamento As Integer
    Private ano As String
    ''' <summary>
    ''' Public fields written by StartPrint from the user's format choice and read by Imprime when
    ''' publishing.
    ''' </summary>
    Public Extensao As String
    Public tipoFicheiro As DownloadContentType


    Public Sub New(ByVal _candidatos As List(Of CandidaturaCab), ByVal _codigoAgrupamento As Integer, ByVal _ano As String)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "MLR")
        ButtonToolTip = "Lista de candidatos redutores de turma "
        candidatos = _candidatos
        codigoAgrupamento = _codigoAgrupamento
        ano = _ano
    End Sub

#Region "IAmReportButton"

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag and then runs the private Print, which validates the data before any
    ''' dialog opens.
    ''' </summary>
    Public Shadows Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Pre, NivelEnsino.EB1, NivelEnsino.EB23, NivelEnsino.EBi9}
        End Get
    End Property

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each nd In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(nd) = False
            Next
            Return ret
        End Get
    End Property

#End Region

    Private Shadows Sub Print()


        ' With no candidates, only a warning is shown, so StartPrint never runs and _pdf keeps its
        ' previous value.
        If candidatos Is Nothing OrElse candidatos.Count = 0 Then
            MyMsg.W("Não existem candidatos redutores.")
        Else
            PrePrint.Open(AddressOf StartPrint, PrePrint.Opcao.PDF_DOC_Excel)
        End If

    End Sub

    Private Sub StartPrint(ByVal data As PrePrintDTO)
        tipoFicheiro = data.Formato
        Extensao = data.Extensao

        ' Imprime runs as the task's work and Final as its completion callback.
        Dim task = New ASyncTask(300, "", Nothing)
        task.Run(AddressOf Imprime, AddressOf Final)
    End Sub

    Private Sub Imprime()

        Using mapaCandidatos As New Relatorios.Alunos.ListaDeRedutores

            Dim listaDeCandidatos As New List(Of Relatorios.Alunos.ListaDeRedutores.Formula)

            ' Rows are grouped by pupil in name order. Within a pupil they follow preference order
            ' and include only lines for this grouping. For example, lines with preferences 2 and
            ' 1 give two rows, ordered 1 then 2. A pupil with no matching line gives no row.
            For Each candidatura In (From x In candidatos Order By x.NomeAluno Ascending)
                'escola em que a criança vai ser admitida
                Dim linhasDeCandidaturas = candidatura.LinhasCandidatura.FindAll(Function(x) x.CodigoAgrupamento = codigoAgrupamento)

                For Each linha In (From x In linhasDeCandidaturas Order By x.OrdemPreferencia Ascending)
                    Dim formula As New Relatorios.Alunos.ListaDeRedutores.Formula

                    ' This report takes the year text from each application line rather than from
                    ' the ano field.
                    formula.Ano = linha.AnoDescricao
                    formula.NomeAluno = candidatura.NomeAluno
                    formula.NomeEncarregado = candidatura.NomeEncEduc
                    formula.NrDeIdentificao = candidatura.NumeroDeIdentificacao
                    formula.Ordem = linha.OrdemPreferencia.ToString
                    formula.Escola = ConverteNomeEscola(linha.NomeEscola)
                    listaDeCandidatos.Add(formula)
                Next
            Next

            ' The whole row list is handed to the report together with the ano passed to the
            ' constructor, before the page is added.
            mapaCandidatos.AddFormula(listaDeCandidatos, ano)
            AddPage(mapaCandidatos, tipoFicheiro, False)

        End Using

        ' Publish uses the stored send flag and chosen format, and its result becomes the value
        ' returned by PDF.
        _pdf = Publish(_send, tipoFicheiro, Extensao, "", False)

    End Sub

    Private Sub Final()
        RaiseEvent PodesImprimir()
    End Sub

    Private Function RemoveMunicipio(ByVal textoATratar As String) As String

        ' Only text before the last comma is kept. For example, "EB Centro, Lisboa" becomes "EB
        ' Centro". No comma, or a comma at index 0, leaves the text unchanged.
        Dim pos As Integer = textoATratar.LastIndexOf(",")
        Dim result As String = textoATratar
        If pos > 0 Then
            result = textoATratar.Substring(0, pos).ToString
        End If
        Return result

    End Function

    Private Function ConverteNomeEscola(ByVal nomeDaEscola As String) As String

        ' The order of replacements matters. "Escola Básica e Secundária" must be shortened before
        ' "Escola Básica", or "Escola Básica e Secundária de X, Y" would give "EB e Secundária de
        ' X" instead of "EBS de X".
        nomeDaEscola = nomeDaEscola.Replace("Jardim de Infância", "JI")
        nomeDaEscola = nomeDaEscola.Replace("Escola Básica e Secundária", "EBS")
        nomeDaEscola = nomeDaEscola.Replace("Escola Básica", "EB")
        nomeDaEscola = nomeDaEscola.Replace("Escola Secundária", "ES")
        nomeDaEscola = RemoveMunicipio(nomeDaEscola)

        Return nomeDaEscola

    End Function

End Class

''' <summary>
''' Lista de candidatos
''' </summary>
''' <remarks></remarks>
Public Class MLC : Inherits ButtonTelerik : Implements IAmReportButton

    Public Event PodesImprimir()

    Private _send As Boolean = True
    Private _pdf As Byte()
    Private candidatos As List(Of CandidaturaCab)
    Private codigoAgrupamento As Integer
    Private ano As String
    ''' <summary>
    ''' Passed to the report's AddFormula and set from mostrarTardio in the constructor.
    ''' </summary>
    Private tardio As Boolean
    Public Extensao As String
    Public tipoFicheiro As DownloadContentType


    Public Sub New(ByVal _candidatos As List(Of CandidaturaCab), ByVal _codigoAgrupamento As Integer, ByVal _ano As String, ByVal mostrarTardio As Boolean)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "MLC")
        ButtonToolTip = "Lista de candidatos"
        candidatos = _candidatos
        codigoAgrupamento = _codigoAgrupamento
        ano = _ano
        tardio = mostrarTardio
    End Sub

#Region "IAmReportButton"

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Shadows Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Pre, NivelEnsino.EB1, NivelEnsino.EB23, NivelEnsino.EBi9}
        End Get
    End Property

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each nd In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(nd) = False
            Next
            Return ret
        End Get
    End Property

#End Region

    Private Shadows Sub Print()


        If candidatos Is Nothing OrElse candidatos.Count = 0 Then
            MyMsg.W("Não existem candidatos redutores.")
        Else
            PrePrint.Open(AddressOf StartPrint, PrePrint.Opcao.PDF_DOC_Excel)
        End If

    End Sub

    Private Sub StartPrint(ByVal data As PrePrintDTO)
        tipoFicheiro = data.Formato
        Extensao = data.Extensao

        ' Word and Excel choices get fixed extensions that replace the one from the dialog. Other
        ' formats keep the dialog's extension.
        If tipoFicheiro = DownloadContentType.Word Then Extensao = ".docx"
        If tipoFicheiro = DownloadContentType.Excel Then Extensao = ".xls"

        Dim task = New ASyncTask(300, "", Nothing)
        task.Run(AddressOf Imprime, AddressOf Final)
    End Sub

    Private Sub Imprime()

        Using mapaCandidatos As New Relatorios.Alunos.ListaDeCandidatos

            Dim listaDeCandidatos As New List(Of Relatorios.Alunos.ListaDeCandidatos.Formula)

            For Each candidatura In (From x In candidatos Order By x.NomeAluno Ascending)
                'escola em que a criança vai ser admitida
                Dim linhasDeCandidaturas = candidatura.LinhasCandidatura.FindAll(Function(x) x.CodigoAgrupamento = codigoAgrupamento)

                ' Unlike MLR, these lines are not re-sorted and keep their order in
                ' LinhasCandidatura.
                For Each linha In linhasDeCandidaturas
                    Dim formula As New Relatorios.Alunos.ListaDeCandidatos.Formula

                    ' Every row carries the same year, the one given to the constructor.
                    formula.Ano = ano
                    formula.NomeAluno = candidatura.NomeAluno
                    formula.NomeEncarregado = candidatura.NomeEncEduc
                    formula.NrDeIdentificao = candidatura.NumeroDeIdentificacao
                    formula.Ordem = linha.OrdemPreferencia.ToString
                    If linha.AnoCurricular = 14 Then
                        formula.Escola = ConverteNomeEscola(linha.NomeEscola) + " " + linha.NomeCurso ' somente no caso de um CEF vamos concatenar o nome do curso
                    Else
                        formula.Escola = ConverteNomeEscola(linha.NomeEscola)
                    End If

                    ' The column reads "Sim" for late applications and is empty otherwise.
                    formula.Tardia = If(candidatura.CandidaturaTardia, "Sim", "")
                    listaDeCandidatos.Add(formula)
                Next
            Next

            ' The late-application flag, not the year, is passed along with the rows.
            mapaCandidatos.AddFormula(listaDeCandidatos, tardio)
            AddPage(mapaCandidatos, tipoFicheiro, False)

        End Using

        _pdf = Publish(_send, tipoFicheiro, Extensao, "", False)

    End Sub

    Private Sub Final()
        RaiseEvent PodesImprimir()
    End Sub

    Private Function RemoveMunicipio(ByVal textoATratar As String) As String

        ' Same rule as in MLR: the text after the last comma is dropped only when the comma is
        ' past index 0.
        Dim pos As Integer = textoATratar.LastIndexOf(",")
        Dim result As String = textoATratar
        If pos > 0 Then
            result = textoATratar.Substring(0, pos).ToString
        End If
        Return result

    End Function

    Private Function ConverteNomeEscola(ByVal nomeDaEscola As String) As String

        ' The same abbreviations in the same order as in MLR, so the longer "e Secundária" form is
        ' matched first.
        nomeDaEscola = nomeDaEscola.Replace("Jardim de Infância", "JI")
        nomeDaEscola = nomeDaEscola.Replace("Escola Básica e Secundária", "EBS")
        nomeDaEscola = nomeDaEscola.Replace("Escola Básica", "EB")
        nomeDaEscola = nomeDaEscola.Replace("Escola Secundária", "ES")
        nomeDaEscola = RemoveMunicipio(nomeDaEscola)

        Return nomeDaEscola

    End Function

End Class
