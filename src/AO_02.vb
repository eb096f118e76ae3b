' Builds a discipline report for the session's class and discipline that shows only the period
' given by the session school year's Periodo. Header values (school year text, period, school,
' class, discipline and grade) go into the report constructor, while the per-student rows go into
' the Formula's Notas list. Print(send) sets _send, runs the private Print and restores the flag
' to True. The bytes are kept in _PDF and then downloaded or published.
Imports InovarServices
Imports InovarMais.Reporting

Public Class AO_02
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "AO02")
        ButtonToolTip = "Pauta da disciplina trimestral"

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
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

#End Region

    Private _send As Boolean = True
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get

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

        Dim sess = SessionHelper.GetFromSession


        Dim rpt As New Angola.AN_1(sess.Report.FK_Turma, sess.Report.FK_Disciplina)

        Dim tri As Relatorios.Alunos.AN02.Relatorio.Trimestre
        ' Periodo 1, 2 and 3 map to Trimestre I, II and III; any other value leaves tri at the
        ' enum's default.
        Select Case sess.AnoLectivo.Periodo
            Case 1
                tri = Relatorios.Alunos.AN02.Relatorio.Trimestre.I
            Case 2
                tri = Relatorios.Alunos.AN02.Relatorio.Trimestre.II
            Case 3
                tri = Relatorios.Alunos.AN02.Relatorio.Trimestre.III
        End Select

        ' The grade label is the year designation with "ª" appended, so a designation "10" becomes
        ' "10ª".
        Dim classe As String = New InovarDal.DALIDENT.NomeAnoEscolar(rpt.turma.Fk_Ano).Designacao & "ª"
        Dim disciplina As String = New InovarDal.DALENSINOBASICO.Disciplina(sess.Report.FK_Disciplina).NomeExtenso

        ' The school name here comes from application state, not from the class's school as it
        ' does in AO_01.
        Dim rel As New Relatorios.Alunos.AN02.Relatorio("", sess.AnoLectivo.Texto, tri, ApplicationHelper.GetFromApplication.Escola.Nome, rpt.turma.Designacao, disciplina, classe)
        Dim f As New Relatorios.Alunos.AN02.Formula

        Dim lNotas As New List(Of Relatorios.Alunos.AN02.Formula.Dados)
        For Each a In rpt.lAlunos

            Dim d As New Relatorios.Alunos.AN02.Formula.Dados
            d.Numero = a.ordem
            d.Nome = a.nome


            ' The same Periodo switch picks which period's fields fill the row; for example,
            ' Periodo 2 copies ct2t, mac2t and cpp2t.
            Select Case sess.AnoLectivo.Periodo
                Case 1
                    d.CT = a.ct1t

                    ' For a.nee students, CT still carries the grade while MAC and CPP show "-".
                    If a.nee Then
                        d.MAC = "-"
                        d.CPP = "-"
                    Else
                        d.MAC = a.mac1t
                        d.CPP = a.cpp1t
                    End If
                Case 2
                    d.CT = a.ct2t

                    If a.nee Then
                        d.MAC = "-"
                        d.CPP = "-"
                    Else
                        d.MAC = a.mac2t
                        d.CPP = a.cpp2t
                    End If
                ' Only the third period fills CAP, CPE and CF; in periods 1 and 2 these fields are
                ' left unassigned on the row.
                Case 3
                    d.CT = a.ct3t

                    If a.nee Then
                        d.MAC = "-"
                        d.CPP = "-"
                        d.CAP = "-"
                        d.CPE = "-"
                        d.CF = "-"
                    Else
                        d.MAC = a.mac3t
                        d.CPP = a.cpp3t
                        d.CAP = a.cap
                        d.CPE = a.cpe
                        d.CF = a.cf
                    End If
            End Select

            lNotas.Add(d)
        Next

        f.Notas = lNotas

        rel.SetToReport(f)

        _PDF = rel.ToPDF
        ' True (the default) returns the file as a download; False publishes an ImprimeRelatorio
        ' message carrying the session id and the bytes.
        If _send Then
            SendFile(_PDF, "AO02.pdf", InovarMais.Core.Shared.DownloadContentType.PDF)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _PDF, "AO02", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        End If
    End Sub
End Class
