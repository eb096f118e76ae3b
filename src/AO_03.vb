' Builds a per-period report for the session's class and discipline, whose columns are a variable
' list of parameters that AN_3 supplies for the current Periodo. Each student row is built as a
' name/value dictionary with the fixed keys Parametro1 to Parametro15 and is then copied onto the
' row object by UtilService.SetValuesOfDictionaryTo. Delivery uses the same _send pattern:
' Print(send) sets the flag, runs the private Print and restores it to True.
Imports InovarServices
Imports InovarMais.Reporting

Public Class AO_03
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "AO03")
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

        Dim util As New GLOBAL_.UtilService

        Dim sess = SessionHelper.GetFromSession
        ' The period is passed in, so the parameter list and each student's values belong to that
        ' period.
        Dim rpt As New Angola.AN_3(sess.Report.FK_Turma, sess.Report.FK_Disciplina, sess.AnoLectivo.Periodo)

        Dim tri As Relatorios.Alunos.AN03.Relatorio.Trimestre
        Select Case sess.AnoLectivo.Periodo
            Case 1
                tri = Relatorios.Alunos.AN03.Relatorio.Trimestre.I
            Case 2
                tri = Relatorios.Alunos.AN03.Relatorio.Trimestre.II
            Case 3
                tri = Relatorios.Alunos.AN03.Relatorio.Trimestre.III
        End Select

        Dim r As New Relatorios.Alunos.AN03.Relatorio
        Dim f As New Relatorios.Alunos.AN03.Formula
        Dim lNotas As New List(Of Relatorios.Alunos.AN03.Formula.Dados)

        ' The header fields are filled once, before the student loop; only the rows vary per
        ' student.
        f.Classe = New InovarDal.DALIDENT.NomeAnoEscolar(rpt.turma.Fk_Ano).Designacao & "ª"
        f.Disciplina = New InovarDal.DALENSINOBASICO.Disciplina(sess.Report.FK_Disciplina).NomeExtenso
        f.Escola = New InovarDal.DALIDENT.EscolasAgrupamento(rpt.turma.Fk_Escola).NomeEscola

        f.Turma = rpt.turma.Designacao

        For Each a In rpt.lAlunos
            Dim d As New Relatorios.Alunos.AN03.Formula.Dados
            d.Numero = a.ordem
            d.Nome = a.nome
            d.Avaliacao = a.aval

            Dim dic As New Dictionary(Of String, Object)

            ' The row has 15 fixed slots. With 4 parameters, slots 1–4 get each parameter's name
            ' and this student's value, and slots 5–15 get empty strings. Parameters past the
            ' fifteenth are not shown.
            For i = 1 To 15
                If i > rpt.lParametros.Count Then
                    dic("Parametro" & i & "_Nome") = ""
                    dic("Parametro" & i & "_Valor") = ""
                Else
                    ' Slot i reads parameter i - 1 because lParametros is zero-based, and the same
                    ' parameter object is the key into the student's dicParametros.
                    Dim param = rpt.lParametros(i - 1)
                    dic("Parametro" & i & "_Nome") = param.Parametro
                    dic("Parametro" & i & "_Valor") = a.dicParametros(param)
                End If
            Next

            ' Copies the 30 name and value entries built above onto the row d.
            util.SetValuesOfDictionaryTo(dic, d)

            lNotas.Add(d)
        Next

        f.Notas = lNotas

        r.SetToReport(f)

        _PDF = r.ToPDF
        If _send Then SendFile(_PDF, "AO03.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _PDF, "AO03", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
    End Sub
End Class
