' Exports the student statistics table from the session report as an XLSX byte array, as a
' Telerik-style button rather than a user control. The constructor sets the button's text and
' tooltip, which also serve as the report's names. It then registers Print as the click action.
' The parameterless Print does the export, and the _send field decides whether the bytes go to the
' browser or into _pdf for the PDF property.
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared

Public Class EXEstatisticaAluno
    Inherits ButtonTelerik
    Implements IAmReportButton


    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()

        'Do not translate.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EX")
        ButtonToolTip = "Exportação excel."

        SetActionToPrintClick(AddressOf Print)

    End Sub

    ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, System.Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn = New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded entry is False, so no extra data is requested.
            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(value) = False

            Next
            Return toReturn
        End Get
    End Property

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag keeps the passed value after the run. Later calls to the parameterless Print
        ' therefore use it too.
        _send = send
        Print()
    End Sub

    Private _send As Boolean = True
    ''' <summary>
    ''' Holds XLSX bytes from the latest non-sending run, and Nothing before any.
    ''' </summary>
    Private _pdf As Byte()

    Private Sub Print()

        Dim ExcelByteArray As Byte()

        ExcelByteArray = SessionHelper.GetFromSession().Report.Reporting_DataTable_Estatistica_Alunos().ExportToNewXLSXByteArrayExcel(False, "")

        '2. Do Something with the array!

        If _send Then
            ' Downloads always use the fixed name Excel.xlsx.
            SendFile(ExcelByteArray, "Excel.xlsx", DownloadContentType.Excel)
        Else
            _pdf = ExcelByteArray
        End If

    End Sub
End Class
