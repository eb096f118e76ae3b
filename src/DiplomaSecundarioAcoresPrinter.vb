' Builds a two-page secondary diploma PDF in the layout of a DiplomaSecundarioAcoresPrintHelper.
' The front page carries the graduate's name, parents, birth date and place, course, mean, school,
' and the term and issue data of a DTODiplomaSecundario. The back page lists every course unit
' with its grade. All coordinates come from FieldsPositions.Config, and back-page rows are taken
' by index from PosicoesLinhas. Create builds the file and always sends it as a download; no RGPD
' log is written here.
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs
Imports InovarServices.DALDTOs.Diplomas
Imports InovarServices.DALDTOs.Diplomas.Curso
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Public Class DiplomaSecundarioAcoresPrinter
    Inherits InovarMais.Core.Web.UserControlBase

    Private _FieldsPositions As DiplomaSecundarioAcoresPrintHelper
    Private _Info As DTODiplomaSecundario
    ReadOnly myfont As XFont = New XFont("Helvetica", 10, XFontStyle.Regular, New XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.Unicode, PdfFontEmbedding.Always))
    Const NumeroMaxLinhaCurso As Integer = 40
    Private sUtils As InovarServices.GLOBAL_.UtilService = New InovarServices.GLOBAL_.UtilService()

    Public Property FieldsPositions As DiplomaSecundarioAcoresPrintHelper
        Get
            Return Me._FieldsPositions
        End Get
        Set(value As DiplomaSecundarioAcoresPrintHelper)
            Me._FieldsPositions = value
        End Set
    End Property

    Public Property Info As DTODiplomaSecundario
        Get
            Return Me._Info
        End Get
        Set(value As DTODiplomaSecundario)
            Me._Info = value
        End Set
    End Property

    Public Sub New(ByVal fieldsPositions As DiplomaSecundarioAcoresPrintHelper, ByVal infoDiplona As DTODiplomaSecundario)
        Me._FieldsPositions = fieldsPositions
        Me._Info = infoDiplona
    End Sub

    Public Sub Create(fileName As String)
        Dim byt As Byte() = Nothing

        Using stream = New System.IO.MemoryStream()
            Using doc As PdfDocument = New PdfDocument(stream)
                Dim margin As Single = 10
                Dim page As PdfPage = doc.AddPage()
                ' Both pages get a 10-unit trim margin except at the bottom, and the front page
                ' height is used for the Y on both pages.
                page.TrimMargins.All = margin
                page.TrimMargins.Bottom = 0
                Dim page2 As PdfPage = doc.AddPage()
                page2.TrimMargins.All = margin
                page2.TrimMargins.Bottom = 0

                Dim height As XUnit = page.Height

                Using xgr As XGraphics = XGraphics.FromPdfPage(page)

                    Dim pos = FieldsPositions.Config
                    AddText(xgr, pos.PosicaoNome, Info.Diplomado.Nome, height)
                    AddText(xgr, pos.PosicaoNomeFiliacao1, Info.Diplomado.Pai, height)
                    AddText(xgr, pos.PosicaoNomeFiliacao2, Info.Diplomado.Mae, height)
                    ' The day is converted to text without padding, so the 5th prints as "5".
                    AddText(xgr, pos.PosicaoDiaNascimento, Info.Diplomado.DataNascimento.Day, height)
                    ' The month number is looked up in the dictionary from
                    ' UtilService.GetDicionarioMeses and the result is lower-cased.
                    AddText(xgr, pos.PosicaoMesNascimento, InovarServices.GLOBAL_.UtilService.GetDicionarioMeses()(Info.Diplomado.DataNascimento.Month).ToLower(), height)
                    ' Only the digits after the first two of the year are printed, e.g. 2005 gives
                    ' "05".
                    AddText(xgr, pos.PosicaoAnoNascimento, Info.Diplomado.DataNascimento.Year.ToString().Substring(2), height)
                    AddText(xgr, pos.PosicaoNaturalidadeFeguesia, Info.Diplomado.FreguesiaNaturalidade, height)
                    AddText(xgr, pos.PosicaoNaturalidadeConselho, Info.Diplomado.ConcelhoNaturalidade, height)
                    AddText(xgr, pos.PosicaoAreaDeFormacao, Info.Curso.Nome, height)
                    AddText(xgr, pos.PosicaoDecreto, Info.Curso.Decreto, height)
                    AddText(xgr, pos.PosicaoMedia, Info.Curso.Media, height)

                    Dim escola1 = ""
                    Dim escola2 = ""
                    escola1 = Info.Escola
                    ' Only names longer than 24 characters are split; shorter ones go whole on the
                    ' first school line. Example: "Escola Secundaria da Cidade Nova" (32) splits
                    ' into " Escola Secundaria da" (21) and " Cidade Nova", because adding "
                    ' Cidade" would reach 28.
                    If Info.Escola.Length > 24 Then
                        escola1 = GetDicOfSpitedString(Info.Escola, 24)(1)
                        escola2 = GetDicOfSpitedString(Info.Escola, 24)(2)
                    End If

                    AddText(xgr, pos.PosicaoEscola1, escola1, height)
                    AddText(xgr, pos.PosicaoEscola2, escola2, height)
                    AddText(xgr, pos.PosicaoFeguesiaEscola, Info.FreguesiaEscola, height)
                    AddText(xgr, pos.PosicaoConselhoEscola, Info.ConcelhoEscola, height)

                    ' The issue place and date are drawn twice, once here for the term and once
                    ' for the issue block below.
                    AddText(xgr, pos.PosicaoLocalTermo, Info.Emissao.Local, height)
                    AddText(xgr, pos.PosicaoDiaTermo, Info.Emissao.Dia, height)
                    AddText(xgr, pos.PosicaoMesTermo, Info.Emissao.Mes, height)
                    AddText(xgr, pos.PosicaoAnoTermo, Info.Emissao.Ano, height)

                    AddText(xgr, pos.PosicaoFolhaTermo, Info.Folha, height)
                    ' The book-year position takes the course's year of conclusion.
                    AddText(xgr, pos.PosicaoAnoLivroTermo, Info.Curso.AnoConclusao, height)

                    AddText(xgr, pos.PosicaoLocalEmissao, Info.Emissao.Local, height)
                    AddText(xgr, pos.PosicaoDiaEmissao, Info.Emissao.Dia, height)
                    AddText(xgr, pos.PosicaoMesEmissao, Info.Emissao.Mes, height)
                    AddText(xgr, pos.PosicaoAnoEmissao, Info.Emissao.Ano, height)



                End Using

                Using xgr2 As XGraphics = XGraphics.FromPdfPage(page2)

                    ' The three components are joined in the order general, specific, technical,
                    ' so one running row index covers all of them.
                    Dim l As List(Of LinhaComponente) = New List(Of LinhaComponente)
                    l.AddRange(Info.Curso.ComponenteGeral)
                    l.AddRange(Info.Curso.ComponenteEspecifica)
                    l.AddRange(Info.Curso.ComponenteTecnica)

                    AddText(xgr2, height, l)
                End Using

                doc.Save(stream, False)
                byt = stream.ToArray()
            End Using
        End Using

        If byt IsNot Nothing Then SendFile(byt, fileName, DownloadContentType.application)
    End Sub

    Private Sub AddText(ByVal gfx As XGraphics, position As Ponto2D, text As String, ByVal pageHeight As Single)
        If (Not String.IsNullOrEmpty(text)) Then
            gfx.DrawString(text, myfont, XBrushes.Black, position.X, position.GetY(pageHeight))
        End If
    End Sub

    ''' <summary>
    ''' Row i uses the i-th entry of PosicoesLinhas, whose first three points place the unit name,
    ''' the grade and the PorExtenso2 text. PosicoesLinhas must have at least as many entries as
    ''' there are rows, because ElementAtOrDefault yields Nothing past the end and lp(0) then fails.
    ''' </summary>
    Private Sub AddText(ByVal gfx As XGraphics, ByVal pageHeight As Single, l As List(Of LinhaComponente))
        Dim tot = l.Count
        For i = 1 To tot
            Dim lp = FieldsPositions.Config.PosicoesLinhas.ElementAtOrDefault(i - 1)
            AddText(gfx, New Ponto2D(lp(0).X, lp(0).Y), l(i - 1).UnidadeCuricular, pageHeight)

            Dim txtPos2 = l(i - 1).Nota
            ' Without a grade only the unit name is drawn; a non-numeric grade leaves the third
            ' column blank.
            If (Not String.IsNullOrEmpty(txtPos2)) Then
                AddText(gfx, New Ponto2D(lp(1).X, lp(1).Y), txtPos2, pageHeight)

                Dim txtPos3 As String = ""
                If (IsNumeric(txtPos2)) Then
                    txtPos3 = sUtils.PorExtenso2(txtPos2)
                End If
                AddText(gfx, New Ponto2D(lp(2).X, lp(2).Y), txtPos3, pageHeight)
            End If
        Next
    End Sub

    Private Function GetDicOfSpitedString(str As String, tamanho As Integer) As Dictionary(Of Integer, String)
        Dim ret As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        ret(1) = ""
        ret(2) = ""

        If str Is Nothing Then Return ret
        If Not str.Contains(" ") Then Return ret

        Dim words = str.Split(" ")
        Dim n = 1
        For Each w As String In words
            Dim s = ret(n) + " " + w
            If n = 1 AndAlso s.Length > tamanho Then
                n = 2
            End If
            ret(n) += " " + w
        Next

        Return ret
    End Function


End Class
