' Adds the EB148 transport map report as a print button. A click builds a view model for the
' session's school year and opens a dialog for choosing buses. The dialog's callback turns the
' chosen buses into a table, and that table becomes either a Crystal Reports PDF or an Excel
' workbook, depending on the format picked in the dialog. The vm field carries the view model from
' Print to the callback, so GenerateReport only works after Print has run.
Imports System.ComponentModel
Imports System.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports EnsinoBasico.Msg
Imports InovarAlunos.Relatorios.EnsinoBasico
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.WebUI
Imports InovarServices
Imports InovarServices.Transportes

Public Class EB148
    Inherits ButtonReport
    Implements IAmReportButton

    ''' <summary>
    ''' Starts as True, so a plain button click, which runs the parameterless Print, sends the file
    ''' for download. Print(send) overwrites it first, and False makes the PDF path publish the file
    ''' instead.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Backs the PDF property. Only GenerateReportPdf sets it, so after an Excel export it still
    ''' holds whatever PDF was made before.
    ''' </summary>
    Private _pdf() As Byte

    Private vm As ImpressaoTransportsVM

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each t In [Enum].GetValues(GetType(ReportDataNeeded))
                ' Every flag starts as False, so the dictionary has one entry for each
                ' ReportDataNeeded value, and only Aluno is switched on below.
                dict(CType(t, ReportDataNeeded)) = False
            Next

            dict(ReportDataNeeded.Aluno) = True
            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get

    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Sub New()
        ButtonText = "EB148"
        ButtonToolTip = "Mapa de transportes"
        ' Binds the click to the private Print rather than Print(send), so _send keeps whatever
        ' value it already had.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        vm = New ImpressaoTransportsVM(SessionHelper.GetFromSession().AnoLectivo.Inteiro)

        Dim f As New JEscolherAutocarros()

        f.PopulateForm(CType(vm.GetAutocarros(), List(Of AutocarroEscolar)))

        ' GenerateReport receives the bus codes and the download format chosen in the dialog.
        f.SelecionouAutoCarros = AddressOf GenerateReport


        f.ShowDialog()
    End Sub

    Private Sub GenerateReport(l As RetornoAutocarrosParaImpressao)

        Dim dt = vm.GetTableToPrint(l.lAuto)

        ' The table is empty when no enrolment matched the chosen buses. In that case the user
        ' gets a warning and nothing is exported.
        If dt.Rows.Count = 0 Then
            MyMsg.W("Não existem dados para imprimir.")
            Return
        End If
        If l.DownloadContentType = DownloadContentType.PDF Then
            GenerateReportPdf(dt)
        Else
            GenerateReportExcel(dt)
        End If

    End Sub


    Public Sub GenerateReportPdf(dt As DataTable)
        Using r As New EB148_Transportes()

            ' The report's first table is fed the DataTable as built by GetTableToPrint, so its
            ' fields rely on the original Disc and Num_Proc column names.
            r.Database.Tables(0).SetDataSource(dt)

            With New DTOReport()
                .FillHeader(r.Subreports(0))
                ' The session's school-year text fills the report's AnoLectivo formula, between
                ' filling the header subreport and the footer subreport.
                r.DataDefinition.FormulaFields("AnoLectivo").Text = .MySession.AnoLectivo.Texto.ToCrystal()
                .FillFooter(r.Subreports(1), Me.NomeReduzidoRelatorio)

                Me._pdf = r.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray
            End With

            ' With _send true the PDF goes to the user as a download. Otherwise it is published on
            ' the bus with the session id, so another part of the program can handle it.
            If Me._send Then
                MyBase.SendFile(Me._pdf, Me.NomeReduzidoRelatorio & ".pdf", DownloadContentType.PDF)
            Else
                Bus.Publish(New ImprimeRelatorio(MyBase.SessionId, Me._pdf, Me.NomeReduzidoRelatorio, ".pdf", DownloadContentType.PDF))
            End If
        End Using
    End Sub


    Public Sub GenerateReportExcel(dt As DataTable)

        ' These renames must match the column names created in GetTableToPrint. They change dt
        ' itself, and the Nome column keeps its name.
        dt.Columns("Disc11").ColumnName = "Condutor"
        dt.Columns("Disc12").ColumnName = "Percurso"
        dt.Columns("Num_Proc").ColumnName = "Processo"
        dt.Columns("Disc17").ColumnName = "Turma"

        ' In Portuguese weekday numbering, 2ª to 6ª are Monday to Friday. M and T mark the morning
        ' and afternoon cells for each weekday.
        dt.Columns("Disc1").ColumnName = "2ª M"
        dt.Columns("Disc2").ColumnName = "2ª T"
        dt.Columns("Disc3").ColumnName = "3ª M"
        dt.Columns("Disc4").ColumnName = "3ª T"
        dt.Columns("Disc5").ColumnName = "4ª M"
        dt.Columns("Disc6").ColumnName = "4ª T"
        dt.Columns("Disc7").ColumnName = "5ª M"
        dt.Columns("Disc8").ColumnName = "5ª T"
        dt.Columns("Disc9").ColumnName = "6ª M"
        dt.Columns("Disc10").ColumnName = "6ª T"

        Dim myFile = dt.ExportToNewXLSXByteArrayExcel()

        ' Always sends the file for download, whatever _send holds, and leaves _pdf untouched.
        MyBase.SendFile(myFile, Me.NomeReduzidoRelatorio & ".xlsx", DownloadContentType.EXCEL)

    End Sub

End Class
