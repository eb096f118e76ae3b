' Collects the report buttons found on a form's controls and shows them in a report-listing
' dialog. ListagemRelatorios calls DadosLista, which goes through the given controls and, for each
' one with children, calls MaisDados to scan that control's direct children. The scan goes only
' one level down, so nested containers are not searched. MaisDados turns each enabled control
' implementing IAmReportButton into a RelatorioProfissional.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Charts
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL

Public Class PrintHelperProfissional
    Inherits FormBase

    Friend Shared Sub ListagemRelatorios(NomeBarra As String, crtl As Gizmox.WebGUI.Forms.Control.ControlCollection, Optional filter As List(Of String) = Nothing)
        Dim listRelatorios As List(Of RelatorioProfissional) = DadosLista(crtl)
        Dim util As New UtilService

        ' An empty result, including one left empty after a scan error, gives a warning and no
        ' dialog.
        If listRelatorios.Count = 0 Then
            MyMsg.W("Não existem relatórios para visualizar.", "Impressões")
            Return
        End If

        Dim lista As New ListagemRelatoriosProfissional
        lista.Lista = listRelatorios
        lista.nomeBarraImpressao = util.RetiraNumerosDoTexto(NomeBarra)
        lista.nomeBarraImpressao = NomeBarra
        lista.PopulateForm()
        lista.ShowDialog()

    End Sub

    Friend Shared Function DadosLista(crtl As Gizmox.WebGUI.Forms.Control.ControlCollection) As List(Of RelatorioProfissional)
        Dim reportsSource As New List(Of RelatorioProfissional)

        Try
            ' Any exception stops the scan, shows a warning, and returns whatever entries were
            ' gathered before it.
            For Each control As Gizmox.WebGUI.Forms.Control In crtl
                If control.HasChildren Then
                    reportsSource.AddRange(PrintHelperProfissional.MaisDados(control))
                End If
            Next
        Catch ex As Exception
            Dim msg = "Não foi possivel carregar o(s) relatório(s)."
            MyMsg.W(msg, "Impressões")
        End Try

        Return reportsSource

    End Function
    Friend Shared Function MaisDados(crtl As Gizmox.WebGUI.Forms.Control) As List(Of RelatorioProfissional)
        Dim reportsSource As New List(Of RelatorioProfissional)

        For Each control As Gizmox.WebGUI.Forms.Control In crtl.Controls
            If GetType(IAmReportButton).IsAssignableFrom(control.GetType()) AndAlso control.Enabled Then
                Dim nomeBarra As String = ""
                Dim btnReport As IAmReportButton = CType(control, IAmReportButton)

                ' Only the immediate base type is matched, so a class derived one level further
                ' falls to Case Else.
                Select Case (control.GetType.BaseType)
                    Case GetType(ButtonReport_Profissional)
                        nomeBarra = CType(control, ButtonReport_Profissional).NomeOriginalBotao
                    Case GetType(ButtonReport_Profissional_Telerik)
                        nomeBarra = CType(control, ButtonReport_Profissional_Telerik).NomeOriginalBotao
                    Case Else
                        nomeBarra = btnReport.NomeReduzidoRelatorio
                End Select

                Dim nomeRelatorioSemCodigo As String = Trim("(" & btnReport.NomeReduzidoRelatorio & ")")
                ' For example, the long name "Mapa (MG01)" with short name "MG01" becomes "Mapa "
                ' with a trailing space, because only "(MG01)" is removed.
                Dim nomeRelatorio As String = If(btnReport.NomeExtensoRelatorio.Contains(nomeRelatorioSemCodigo), Replace(btnReport.NomeExtensoRelatorio, nomeRelatorioSemCodigo, ""), btnReport.NomeExtensoRelatorio)

                ' Flags the entry when the control also implements IHaveDadosSensiveis.
                Dim ponto As Boolean = GetType(IHaveDadosSensiveis).IsAssignableFrom(control.GetType)

                reportsSource.Add(New RelatorioProfissional(nomeBarra, btnReport.NomeReduzidoRelatorio, nomeRelatorio, btnReport, control.GetType, ponto))
            End If
        Next

        Return reportsSource
    End Function

End Class
