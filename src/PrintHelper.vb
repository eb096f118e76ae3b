' Collects the report buttons placed inside a set of containers, shows them in a listing dialog,
' and resolves certified report names. ListagemRelatorios calls DadosLista, which passes each
' top-level control that has children to MaisDados. MaisDados turns each IAmReportButton child
' into a Relatorio, and no dialog opens when none is found.
Imports Gizmox.WebGUI.Forms
Imports InovarServices

Public Class PrintHelper
    Inherits Form

    Public Shared Sub ListagemRelatorios(crtl As Control.ControlCollection, mostraOcultos As Boolean)
        Dim tempList As List(Of Relatorio) = DadosLista(crtl, mostraOcultos)
        If (tempList.Count = 0) Then Exit Sub
        Using jl As JListagemRelatorios = New JListagemRelatorios
            jl.PopulateForm(tempList)
            jl.ShowDialog()
        End Using
    End Sub

    Private Shared Function DadosLista(crtl As Control.ControlCollection,
                                mostraOcultos As Boolean) As List(Of Relatorio)
        Dim res = New List(Of Relatorio)
        Try
            ' Only two levels are searched, so buttons must be direct children of a container in
            ' crtl. Any exception shows a warning and returns the reports gathered up to that
            ' point.
            For Each c As Control In crtl
                If c.HasChildren Then
                    res.AddRange(MaisDados(c, mostraOcultos))
                End If
            Next
        Catch ex As Exception
            MyMsg.W("Não foi possível carregar o(s) relatório(s).")
        End Try
        Return res
    End Function
    Private Shared Function MaisDados(crtl As Control, mostraOcultos As Boolean) As List(Of Relatorio)
        Dim res = New List(Of Relatorio)
        For Each c As Control In crtl.Controls
            ' Hidden buttons are included only when mostraOcultos is True; the Relatorio still
            ' records the real Visible state.
            If mostraOcultos OrElse c.Visible Then
                If GetType(IAmReportButton).IsAssignableFrom(c.GetType) Then
                    Dim rpt = CType(c, IAmReportButton)
                    Dim temDadosSensiveis As Boolean = GetType(IHaveDadosSensiveis).IsAssignableFrom(c.GetType)
                    Dim autores As String = Trim("(" + rpt.NomeReduzidoRelatorio + ")")
                    ' The bracketed short name is stripped from the long name, so long "Pauta
                    ' (P002)" with short "P002" becomes "Pauta ", keeping the space. CInt(c.Tag)
                    ' needs a Tag convertible to Integer; otherwise it throws and ends the search
                    ' in DadosLista.
                    Dim nomeExterno As String = If(rpt.NomeExtensoRelatorio.Contains(autores), Replace(rpt.NomeExtensoRelatorio, autores, ""), rpt.NomeExtensoRelatorio)
                    res.Add(New Relatorio(rpt.NomeReduzidoRelatorio, nomeExterno, rpt, c.Visible, CInt(c.Tag), c.ToString, temDadosSensiveis, False))
                End If
            End If
        Next
        Return res
    End Function


    Public Shared Function DevolveNomeRelatorioComCertificacao(nomeMenu As String, buttontext As String) As String
        Dim botaoService As New InovarServices.EnsinoBasico.BotaoImpressaoService()
        Dim getRel As String = botaoService.Get_ButtonCertified(nomeMenu)

        If getRel = "" Then Return buttontext
        Return getRel
    End Function


End Class
