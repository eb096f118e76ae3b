' Draws an Azores diploma as a one-page PDF. It places the student's identity, the school, the
' completion record and the issue date at the coordinates from FieldsPositions.Config. The file is
' then either sent to the user or published on the bus. Info supplies every value. Both properties
' come from the constructor and must be set before Create runs, and Info.DataConclusao must hold a
' date.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Collections

Partial Class DiplomaAcoresPrinter

    Public Property Info As InovarServices.CertificadoInfoAluno
    Public Property FieldsPositions As InovarServices.EnsinoBasico.DiplomaAcoresPrintHelper

    Public Sub New(fieldsPositions As InovarServices.EnsinoBasico.DiplomaAcoresPrintHelper, infoDiplona As InovarServices.CertificadoInfoAluno)
        Me.FieldsPositions = fieldsPositions
        Me.Info = infoDiplona
    End Sub

    ''' <summary>
    ''' A single font object shared by all instances: 10-point Helvetica, WinAnsi encoded and not
    ''' embedded in the file.
    ''' </summary>
    Private Shared ReadOnly myfont = New PdfSharp.Drawing.XFont("Helvetica", 10, PdfSharp.Drawing.XFontStyle.Regular, New PdfSharp.Drawing.XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.WinAnsi, PdfSharp.Pdf.PdfFontEmbedding.None))

    Private Shared docName As String = "DiplomaAcores.pdf"

    ''' <summary>
    ''' Writes a one-page diploma PDF with student, school and record details at the configured
    ''' positions and sends it as fileName (when send is False, hands it to the bus instead); returns the PDF.
    ''' </summary>
    Public Function Create(ByVal fileName As String, Optional ByVal send As Boolean = True) As Byte()
        Dim arr As Byte() = Nothing
        Using stream As New System.IO.MemoryStream
            ' The PDF is written into the memory stream. Its bytes are copied out after Save,
            ' while both objects are still open.
            Using pdf As New PdfSharp.Pdf.PdfDocument(stream)
                Dim p As PdfSharp.Pdf.PdfPage = pdf.AddPage
                Dim h As PdfSharp.Drawing.XUnit = p.Height
                ' Create graphics
                Using gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(p)
                    Dim meses = InovarServices.GLOBAL_.UtilService.GetDicionarioMeses()
                    Dim conf = FieldsPositions.Config
                    ' certificado
                    AddText(gfx, conf.PosicaoNome, Info.Aluno, h)
                    AddText(gfx, conf.PosicaoNomeFiliacao1, Info.Filiacao1, h)
                    AddText(gfx, conf.PosicaoNomeFiliacao2, Info.Filiacao2, h)
                    ' Day and year integers reach AddText through the implicit conversion to its
                    ' String parameter.
                    AddText(gfx, conf.PosicaoDiaNascimento, Info.DataNascimento.Day, h)
                    ' The month number is mapped to text through the month dictionary. An empty
                    ' fallback makes AddText leave that field blank.
                    AddText(gfx, conf.PosicaoMesNascimento, meses.Try(Info.DataNascimento.Month, ""), h)
                    ' Only two year digits are printed: a birth year of 2011 appears as "11".
                    AddText(gfx, conf.PosicaoAnoNascimento, Info.DataNascimento.Year.ToString.Substring(2), h)
                    AddText(gfx, conf.PosicaoNaturalidadeFeguesia, Info.Fregesia, h)
                    AddText(gfx, conf.PosicaoNaturalidadeConselho, Info.Concelho, h)
                    AddText(gfx, conf.PosicaoEscola, Info.NomeEscola, h)
                    AddText(gfx, conf.PosicaoFeguesiaEscola, Info.FregesiaEscola, h)
                    AddText(gfx, conf.PosicaoConselhoEscola, Info.ConcelhoEscola, h)
                    ' DataConclusao is read through Value, so it must hold a date, or
                    ' InvalidOperationException is thrown before anything is saved.
                    AddText(gfx, conf.PosicaoDiaTermo, Info.DataConclusao.Value.Day, h)
                    AddText(gfx, conf.PosicaoMesTermo, meses.Try(Info.DataConclusao.Value.Month, ""), h)
                    AddText(gfx, conf.PosicaoAnoTermo, Info.DataConclusao.Value.Year, h)
                    AddText(gfx, conf.PosicaoFolhaTermo, Info.Folha, h)
                    AddText(gfx, conf.PosicaoPosibilidade, Info.Possibilidade, h)
                    ' The place of issue reuses the school's municipality, the same value printed
                    ' at PosicaoConselhoEscola.
                    AddText(gfx, conf.PosicaoLocalEmissao, Info.ConcelhoEscola, h)
                    AddText(gfx, conf.PosicaoAnoLivroTermo, Info.AnoLivro, h)
                    ' The issue date is the current date at the time Create runs.
                    AddText(gfx, conf.PosicaoDiaEmissao, Now.Day, h)
                    AddText(gfx, conf.PosicaoMesEmissao, meses.Try(Now.Month, ""), h)
                    AddText(gfx, conf.PosicaoAnoEmissao, Now.Year, h)
                End Using
                ' Saving with False keeps the stream open, so ToArray can copy the finished bytes.
                pdf.Save(stream, False)
                arr = stream.ToArray
            End Using
        End Using
        If arr IsNot Nothing Then
            ' For the bus message, the file name is split with IO.Path: "Diploma.pdf" gives
            ' "Diploma" and ".pdf".
            If send Then Me.SendFile(arr, fileName, InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, arr, IO.Path.GetFileNameWithoutExtension(fileName), IO.Path.GetExtension(fileName), InovarMais.Core.Shared.DownloadContentType.PDF))
        End If
        Return arr
    End Function
    Private Sub AddText(gfx As PdfSharp.Drawing.XGraphics, position As InovarServices.EnsinoBasico.Ponto2D, text As String, pageHeight As Single)
        ' Null or empty values leave their position blank. Otherwise the text is drawn in black at
        ' X and at the Y that GetY computes from the page height.
        If Not String.IsNullOrEmpty(text) Then
            gfx.DrawString(text, myfont, PdfSharp.Drawing.XBrushes.Black, position.X, position.GetY(pageHeight))
        End If
    End Sub

End Class
