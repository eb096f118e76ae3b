' Builds a meeting notice for the selected "other" minutes record, using the EB109 report. The
' parameterless Print checks the selection and opens PrePrint with PDF and DOC choices. PrePrint
' calls Print(opts) back with the chosen format. Print(opts) builds the agenda table, composes the
' notice text, fills an EB109 Formula object and hands the report to PublishWithFileName. _send
' controls how the file is published, and the result is kept in _pdf.
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class EB214
    Inherits ButtonTelerik
    Implements IAmReportButton


    Sub New()
        MyBase.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB214")
        MyBase.ButtonToolTip = "Convocatória"
        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub


    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, MyBase.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True for button clicks and is passed straight to PublishWithFileName; only
    ''' Print(send) changes it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF

        Get
            Return _pdf
        End Get
    End Property


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim resp = New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                resp(CType(item, ReportDataNeeded)) = False
            Next
            Return resp
        End Get
    End Property

    Private Sub Print()

        If ReportingHelper.IDAtaOutras = 0 Then
            MyMsg.W("Não seleccionou a convocatória.")
            Return
        End If
        ' The overloaded Print(PrePrintDTO) is the callback, so generation happens only after the
        ' user picks a format.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC)
    End Sub
    Private Sub Print(opts As PrePrintDTO)
        Dim ata = InovarDal.DataAcessFactorys.AtasOutrasFactory.GetAtaById(ReportingHelper.IDAtaOutras)

        Dim estrutura = InovarDal.DataAcessFactorys.AtasOutrasFactory.GetById(ata.IdEstruturaAta)
        ' The room is loaded even when IdSala is 0. formPar.Sala always takes its Abreviatura, but
        ' the notice text mentions the room only for a positive id.
        Dim sala = New InovarDal.DALIDENT.Sala(ata.IdSala)
        Dim ordemDiaDt = New DataTable()

        ordemDiaDt.Columns.Add("NumeroPonto", GetType(String))
        ordemDiaDt.Columns.Add("DescricaoPonto", GetType(String))
        ordemDiaDt.AcceptChanges()

        ' ord is incremented before each row is added, so the first agenda item is numbered 1.
        Dim ord = 0
        For Each o In ata.OrdemDeTrabalhos
            ord += 1
            ordemDiaDt.Rows.Add(ord, o)
        Next

        ' The Using disposes the agenda table once the report has been published.
        Using ordemDiaDt
            Using rep = New Relatorios.Alunos.EB109.Relatorio()
                ' Hours and minutes are zero-padded, so 9:05 becomes "09:05".
                Dim horareu = ata.Data.Hour.ToString.PadLeft(2, "0"c) & ":" & ata.Data.Minute.ToString.PadLeft(2, "0"c)
                Dim listaDt = ordemDiaDt.ToTypedList(Of Relatorios.Alunos.EB109.Formula.Dados)()
                ' The trailing comma makes the text read "horas, na sala X, com"; without a room
                ' it reads "horas, com".
                Dim salatext = If(ata.IdSala > 0, " na sala " & sala.Abreviatura & ",", "")
                Dim texto = "Convocam-se os elementos de " & estrutura.Designacao & " para uma reunião a realizar " &
                            "no dia " & ata.Data.To_ddmmyyyy_ZeroPadded() & ", pelas " & horareu & " horas," & salatext & " com a seguinte ordem de trabalhos:"

                Dim formPar = New Relatorios.Alunos.EB109.Formula()
                formPar.CargoDireccao = ApplicationHelper.GetFromApplication().Escola.TipoOrgaoGestao
                ' DataPorExtenso uses the current date, not the meeting date.
                formPar.DataPorExtenso = Utils.ConstroiDataExtenso(Now, False)
                formPar.DataReuniao = ata.Data.To_ddmmyyyy_ZeroPadded()
                formPar.Freguesia = ApplicationHelper.GetFromApplication().Escola.LocalidadeImpressao
                formPar.HorasReuniao = horareu
                formPar.IDRelatorio = NomeReduzidoRelatorio
                formPar.Sala = sala.Abreviatura
                formPar.TipoConvocatoria = "Reunião de " & estrutura.Designacao
                formPar.Turma = ""
                formPar.ListaDados = listaDt
                formPar.Texto = texto
                rep.SetToReport(formPar)
                ' The value returned by PublishWithFileName becomes the bytes exposed through PDF.
                _pdf = PublishWithFileName(rep, _send, opts.Formato, opts.Extensao, NomeReduzidoRelatorio)

            End Using
        End Using
    End Sub

End Class
