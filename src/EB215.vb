' Builds a meeting notice for the selected department or group minutes, using the EB109 report. It
' follows the same flow as the other notice: Print checks the selection, PrePrint asks for a
' format, and Print(opts) builds the report. This version reads IDAtaDepartamento and
' AtasDepartamentoFactory. The convocation wording and the notice type depend on whether the
' minutes are for a department or a group. _send and _pdf carry the publish mode and the last
' output between calls.
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class EB215
    Inherits ButtonTelerik
    Implements IAmReportButton

    Sub New()
        MyBase.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB215")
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
    ''' Defaults to True for button clicks and is handed to PublishWithFileName; only Print(send)
    ''' changes it.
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

        ' The check uses the department-minutes selection, not the other-minutes id.
        If ReportingHelper.IDAtaDepartamento = 0 Then
            MyMsg.W("Não seleccionou a convocatória.")
            Return
        End If

        ' The overloaded Print(PrePrintDTO) is the callback that runs once a format is chosen.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC)
    End Sub
    Private Sub Print(opts As PrePrintDTO)

        Dim ata = InovarDal.DataAcessFactorys.AtasDepartamentoFactory.GetAta(ReportingHelper.IDAtaDepartamento)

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
        ' For a type that is neither Departamento nor Grupo, both values stay empty. The text then
        ' reads "Convocam-se os elementos para uma reunião" and TipoConvocatoria is blank.
        Dim atadep = ""
        Dim tipoAta = ""
        If ata.Tipo = InovarDal.IdentOrmModel.Atas.TipoAta.Departamento Then
            Dim dep = InovarDal.DataAcessFactorys.DepartamentosFactory.GetById(ata.IdDepartamento)
            ' UCase makes the check case-insensitive and stops the word repeating. "Departamento
            ' de Ciências" gives " do Departamento de Ciências", while "Ciências" gives " do
            ' departamento Ciências".
            If UCase(dep.Designacao).StartsWith("DEPARTAMENTO") Then
                atadep += " do " & dep.Designacao
            Else
                atadep += " do departamento " & dep.Designacao
            End If
            tipoAta = "Reunião de departamento"
        ElseIf ata.Tipo = InovarDal.IdentOrmModel.Atas.TipoAta.Grupo Then
            ' Groups are named directly from ata.Grupo, with no department lookup.
            atadep += " do grupo " & ata.Grupo
            tipoAta = "Reunião de grupo"
        End If

        Using ordemDiaDt
            Using rep = New Relatorios.Alunos.EB109.Relatorio()
                ' Hours and minutes are zero-padded, so 14:30 stays "14:30" and 8:00 becomes
                ' "08:00".
                Dim horareu = ata.Data.Hour.ToString.PadLeft(2, "0"c) & ":" & ata.Data.Minute.ToString.PadLeft(2, "0"c)
                Dim listaDt = ordemDiaDt.ToTypedList(Of Relatorios.Alunos.EB109.Formula.Dados)()
                ' The room text appears only for a positive IdSala, but formPar.Sala is always
                ' taken from the loaded room.
                Dim salatext = If(ata.IdSala > 0, " na sala " & sala.Abreviatura & ",", "")
                Dim texto = "Convocam-se os elementos" & atadep & " para uma reunião a realizar " &
                            "no dia " & ata.Data.To_ddmmyyyy_ZeroPadded() & ", pelas " & horareu & " horas," & salatext & " com a seguinte ordem de trabalhos:"

                Dim formPar = New Relatorios.Alunos.EB109.Formula()
                formPar.CargoDireccao = ApplicationHelper.GetFromApplication().Escola.TipoOrgaoGestao
                ' DataPorExtenso is built from the current date rather than the meeting date.
                formPar.DataPorExtenso = Utils.ConstroiDataExtenso(Now, False)
                formPar.DataReuniao = ata.Data.To_ddmmyyyy_ZeroPadded()
                formPar.Freguesia = ApplicationHelper.GetFromApplication().Escola.LocalidadeImpressao
                formPar.HorasReuniao = horareu
                formPar.IDRelatorio = NomeReduzidoRelatorio
                formPar.Sala = sala.Abreviatura
                ' The notice type follows the department or group branch above, and stays blank
                ' for any other type.
                formPar.TipoConvocatoria = tipoAta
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
