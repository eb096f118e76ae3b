Imports Relatorios.Alunos
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarServices.GLOBAL_

Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core
Imports InovarMais.Core.Web

''' <summary>
''' Prints the 9th-year diploma for the session's FK_Aluno using the MOD0022 print
''' configuration.
''' </summary>
Public Class EB03D
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis


#Region " Globals "

    Private _send As Boolean = True
    Private _pdf() As Byte
    Private _periodo As Integer

#End Region

#Region " Construtor "

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB03D")
        Me.ButtonToolTip = "Imprimir Diploma 9º ano"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "IAmReportButton interface"

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            PDF = _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            NomeExtensoRelatorio = Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            NomeReduzidoRelatorio = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        'Somente estava sendo enviado Report sem os dados, adicionei Me.Print() 12/02/2021
        Me.Print()
        _send = True
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() _
    Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) _
    Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each vEnumCode In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(vEnumCode) = False
            Next
            dict(ReportDataNeeded.Turma) = True
            Return dict
        End Get
    End Property
#End Region

#Region " Métodos Privados "
    Private Sub Print()

        Dim svc As New DiplomasService

        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim ss As SessionHelper = SessionHelper.GetFromSession
        Dim dh As InovarServices.EnsinoBasico.DiplomaMOD0022PrintHelper = svc.GetConfigImpressaoDiplomaMOD0022
        Dim dados As InovarServices.DALDTOs.DTOInfoToDiplomaMOD0022 = (New DiplomasService).GetInfoToDiplomaMOD0022(ss.Report.FK_Aluno, app.Escola.NomeImpressao)
        ' Nothing means the student has no 9th-year qualification, so printing stops before
        ' any field is filled.
        If dados Is Nothing Then
            MyMsg.W("O Aluno Selecionado não tem habilitações para o 9º ano.")
            Exit Sub
        End If
        '' Adiciona o nome e cargo e do Administrativo (Director,P.Executivo etc) da escola ao objecto diploma
        dados.NomeAdministrativo = app.Escola.NomeOrgaoGestao

        '' Adciona o cargo do administrativo
        dados.CargoAdministrativo = app.Escola.TipoOrgaoGestao

        '' o cargo do administrativo deve trazer do PresidenteCompleto com o Cargo
        dados.CargoCertificado = app.Escola.TipoOrgaoGestao

        ' Locality and issue date printed on the diploma come from the school settings and the
        ' server clock, not from the student record.
        dados.LocalidadeDiploma = app.Escola.LocalidadeImpressao
        ' The month is written as a name. On day 7 of month 3 the parts are "7", the
        ' dictionary entry for key 3, and the four-digit year.
        dados.DataDoCertificado = New InovarServices.DALDTOs.DTOInfoToDiplomaMOD0022.DataCertificado(CStr(DateAndTime.Now.Day), GLOBAL_.UtilService.GetDicionarioMeses()(DateAndTime.Now.Month), CStr(DateAndTime.Now.Year))

        ' Checked after the school fields are filled, but a missing completion date still
        ' stops before any printer is created.
        If dados.DataDeConclusao Is Nothing Then
            MyMsg.W("O Aluno Selecionado não tem data de conclusão para o  9º ano.")
            Exit Sub
        End If

        Dim sPrinter As New DiplomaPrinter(dh, dados)

        ' Create below also records the output: the student id, the caller IP, and an action
        ' name made of the short name, a space and the tooltip text.
        sPrinter.Visible = False
        '' adiciona o controlador ao pai
        Me.Controls.Add(sPrinter)
        '' create() como argumento deve conter o nome do ficheiro como é apresentado ao utilizador, na acção de "gerar PDF"
        '' As action name b/c na tabela de log é guardado o nome da funcionalidade que gerou o PDF (agrupando assim facilmente em RELs por nome da funcionalidade)
        _pdf = sPrinter.Create("Diploma" & ss.Report.FK_Aluno & ".pdf", ss.Report.FK_Aluno, General.GetCallerIP(Me), "LandaRia", Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio, RGPD_Helper.GetEntidadeUtilizador(), _send)

    End Sub

#End Region

End Class
