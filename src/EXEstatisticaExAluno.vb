' Exports the ex-student statistics table held by ReportingHelper to an Excel workbook, as a
' ButtonTelerik-based report button. The constructor sets the label and tooltip and registers
' Print as the button's action. The public Print(send) stores the flag in _send and runs the
' private Print. That method either downloads the bytes or keeps them in PDF.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports i9.Services.AtividadesExtra

Public Class EXEstatisticaExAluno
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' True by default, so the button action downloads the file unless Print(False) has set it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Sub New()
        MyBase.New()
        ' The label comes from PrintHelper using this instance's ToString and "EX";
        ' NomeReduzidoRelatorio returns it.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EX")
        ButtonToolTip = "Exportação excel."
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)

            ' Each enum value is set to False, so no extra report data is requested.
            For Each meh In [Enum].GetValues(GetType(ReportDataNeeded))
                r(meh) = False
            Next

            Return r
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The long and short names come from the tooltip and label set in the constructor.
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()
        ' Reads the shared ReportingHelper table at export time.
        Dim _filebytes As Byte() = ReportingHelper.Reporting_DataTable_Estatistica_AlunoEX.ExportToNewXLSXByteArrayExcel()

        If _send Then
            SendFile(_filebytes, "Excel.xlsx", DownloadContentType.ExcelXLSX)
        Else
            ' When not sending, the caller reads the workbook through PDF, even though it is an
            ' XLSX file.
            _pdf = _filebytes
        End If

    End Sub

End Class
