' Builds a per-discipline report for the class and discipline held in the session report
' parameters and delivers it as a PDF. The constructor wires the button click to the print
' routine. Print(send) sets the _send flag, runs the private Print, then restores the flag to
' True, and that flag decides whether the bytes are downloaded or published on the bus. Each run
' stores its bytes in _PDF, which the PDF property exposes.
Imports InovarServices
Imports InovarMais.Reporting

Public Class AO_01
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "AO01")
        ButtonToolTip = "Pauta da disciplina"

        SetActionToPrintClick(AddressOf Print)

    End Sub

#Region "Extender"

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Applies the certification naming helper to ButtonText, which the constructor had
            ' already built with the same helper from "AO01".
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' True sends the file as a download and False publishes a print message; Print(send) puts it
    ''' back to True after each call.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array, so this report declares no teaching level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get

            ' A new dictionary is built on every read: each ReportDataNeeded value is first set to
            ' False, then only Turma and Disciplina are switched on.
            Dim dicData As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                dicData(DirectCast(value, ReportDataNeeded)) = False
            Next

            dicData(ReportDataNeeded.Turma) = True
            dicData(ReportDataNeeded.Disciplina) = True

            Return dicData

        End Get
    End Property

    Private _PDF As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property

    Private Sub Print()

        Dim rptParams = SessionHelper.GetFromSession.Report
        Dim rpt As New Angola.AN_1(rptParams.FK_Turma, rptParams.FK_Disciplina)

        Dim rel As New Relatorios.Alunos.AN01.Relatorio
        Dim f As New Relatorios.Alunos.AN01.Formula

        Dim lNotas As New List(Of Relatorios.Alunos.AN01.Formula.Dados)
        For Each a In rpt.lAlunos
            Dim d As New Relatorios.Alunos.AN01.Formula.Dados
            d.Numero = a.ordem
            d.NomeAluno = a.nome

            ' When a.nee is set, only the three CT columns carry grades, and MAC, CPP and CAP show
            ' "-".
            If a.nee Then
                d.I_Trimestre_CT = a.ct1t
                d.II_Trimestre_CT = a.ct2t
                d.III_Trimestre_CT = a.ct3t

                d.I_Trimestre_MAC = "-"
                d.I_Trimestre_CPP = "-"
                d.II_Trimestre_MAC = "-"
                d.II_Trimestre_CPP = "-"
                d.III_Trimestre_MAC = "-"
                d.III_Trimestre_CPP = "-"

                d.CAP = "-"

            Else

                d.I_Trimestre_MAC = a.mac1t
                d.I_Trimestre_CPP = a.cpp1t
                d.I_Trimestre_CT = a.ct1t

                d.II_Trimestre_MAC = a.mac2t
                d.II_Trimestre_CPP = a.cpp2t
                d.II_Trimestre_CT = a.ct2t

                d.III_Trimestre_MAC = a.mac3t
                d.III_Trimestre_CPP = a.cpp3t
                d.III_Trimestre_CT = a.ct3t

                d.CAP = a.cap
            End If

            lNotas.Add(d)
        Next

        f.AnoLetivo = Angola.AngolaHelper.GetRealAnoLetivo(rpt.turma.AnoLectivo)

        ' Fk_Ano 75, 76 or 77 gives "1º" and 78, 79 or 80 gives "2º"; any other value leaves Ciclo
        ' unassigned.
        If rpt.turma.Fk_Ano.IsIn(75, 76, 77) Then
            f.Ciclo = "1º"
        ElseIf rpt.turma.Fk_Ano.IsIn(78, 79, 80) Then
            f.Ciclo = "2º"
        End If
        f.Classe = New InovarDal.DALIDENT.NomeAnoEscolar(rpt.turma.Fk_Ano).Designacao & "ª"
        f.Disciplina = New InovarDal.DALENSINOBASICO.Disciplina(rptParams.FK_Disciplina).NomeExtenso

        f.Escola = New InovarDal.DALIDENT.EscolasAgrupamento(rpt.turma.Fk_Escola).NomeEscola
        f.Notas = lNotas
        ' Uses the same 75–80 range as the cycle test: Fk_Ano 76 gives "ENSINO SECUNDÁRIO GERAL",
        ' and anything outside the range gives "ENSINO PRIMÁRIO".
        f.TipoEnsino = If(rpt.turma.Fk_Ano.IsBetween(75, 80), "ENSINO SECUNDÁRIO GERAL", "ENSINO PRIMÁRIO")

        f.Turma = rpt.turma.Designacao

        rel.SetToReport(f)

        ' The bytes are stored before delivery, so PDF returns them whichever path _send picks.
        _PDF = rel.ToPDF
        If _send Then SendFile(_PDF, "AO01.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _PDF, "AO01", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))

    End Sub
End Class
