' Renders one diploma page as a PDF by drawing each value of a DTOInfoToDiplomaMOD0022 at the
' coordinates held in a DiplomaMOD0022PrintHelper. The PDF bytes are then either sent to the user
' as a download or published on the bus. Both objects come from the constructor or the properties
' and must be set before Create runs. Create builds the file through Create_Common and then writes
' an RGPD access log for the student, while the obsolete overload builds and sends without
' logging.
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Public Class DiplomaPrinter
    Inherits InovarMais.Core.Web.UserControlBase

    Private _fieldsPositions As DiplomaMOD0022PrintHelper
    Private _Info As DTOInfoToDiplomaMOD0022

    ''' <summary>
    ''' One font instance is shared by all instances of the class: Helvetica 10 regular,
    ''' Unicode-encoded and always embedded, so the PDF shows the same glyphs on machines without
    ''' the font.
    ''' </summary>
    Shared ReadOnly myfont As XFont = New XFont("Helvetica", 10, XFontStyle.Regular, New XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.Unicode, PdfFontEmbedding.Always))
    Private Shared docName As String = "Diploma.pdf"

    Public Property FieldsPositions As DiplomaMOD0022PrintHelper
        Get
            Return Me._fieldsPositions
        End Get
        Set(value As DiplomaMOD0022PrintHelper)
            Me._fieldsPositions = value
        End Set
    End Property

    Public Property Info As DTOInfoToDiplomaMOD0022
        Get
            Return Me._Info
        End Get
        Set(value As DTOInfoToDiplomaMOD0022)
            Me._Info = value
        End Set
    End Property


    Public Sub New(ByVal fieldsPositions As DiplomaMOD0022PrintHelper, ByVal infoDiplona As DTOInfoToDiplomaMOD0022)
        Me._fieldsPositions = fieldsPositions
        Me._Info = infoDiplona
    End Sub

    ''' <summary>
    ''' The PDF is built, sent (or, when send is False, handed to the bus) and returned; the RGPD log is saved after it.
    ''' If building throws, no log entry is written.
    ''' </summary>
    Public Function Create(fileName As String, fkAluno As Integer, ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade, Optional send As Boolean = True) As Byte()
        'Build PDF
        Create = Create_Common(fileName, send)

        'Save RGPD log
        SaveRGPDLog(fkAluno, ip, modulo, vista, entUtilizador)
    End Function

    Private Sub SaveRGPDLog(fkAluno As Integer, ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        ' The student id is wrapped in a one-item list; when no entity is found for it, no log is
        ' written and no error is raised.
        Dim entAluno = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(New List(Of Integer) From {fkAluno}).FirstOrDefault
        If entAluno IsNot Nothing Then
            ' The log names the birth date as the personal data exposed, matching the birth date
            ' drawn on the diploma.
            Dim log = RGPD_Helper.BuildLog(ip, vista, entAluno, New List(Of String) From {"Data de nascimento"}, entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

    ''' <summary>
    ''' Builds and sends the PDF with no RGPD log, discarding the bytes Create_Common returns.
    ''' </summary>
    <Obsolete("Usar metodo com log RGPD")>
    Public Sub Create(fileName As String)
        Create_Common(fileName)
    End Sub

    ''' <summary>
    ''' Draws every field on a single page, saves the document into a memory stream, copies it out
    ''' as a byte array, delivers it according to send and returns the same bytes.
    ''' </summary>
    Private Function Create_Common(fileName As String, Optional send As Boolean = True) As Byte()

        Dim byt As Byte() = Nothing

        Using stream = New System.IO.MemoryStream()
            Using doc As PdfDocument = New PdfDocument(stream)
                Dim page As PdfPage = doc.AddPage()
                ' The page height is passed to each AddText call so that Ponto2D.GetY can derive
                ' the drawing Y from it.
                Dim height As XUnit = page.Height

                Using xgr As XGraphics = XGraphics.FromPdfPage(page)
                    AddText(xgr, FieldsPositions.PosicaoNomeEscola, Info.NomeEscola, height)
                    AddText(xgr, FieldsPositions.PosicaoNomeAdministrativo, _Info.NomeAdministrativo, height)
                    AddText(xgr, FieldsPositions.PosicaoCargoAdministrativo, _Info.CargoAdministrativo, height)
                    AddText(xgr, FieldsPositions.PosicaoNomeDiplomado, _Info.NomeDiplomado, height)
                    ' The fixed "(e)(o) " prefix on this and the next line means the text is never
                    ' empty, so both are drawn even when the place value is empty or Nothing.
                    AddText(xgr, FieldsPositions.PosicaoNaturalidadeFeguesiaDiplomado, "(e)(o) " & _Info.NaturalidadeFeguesiaDiplomado, height)
                    AddText(xgr, FieldsPositions.PosicaoNaturalidadeConcelhoDiplomadoParte1, "(e)(o) " & _Info.NaturalidadeConcelhoDiplomadoParte1, height)
                    AddText(xgr, FieldsPositions.PosicaoNaturalidadeConcelhoDiplomadoParte2, _Info.NaturalidadeConcelhoDiplomadoParte2, height)
                    AddText(xgr, FieldsPositions.PosicaoDataNascimentoDiplomado, _Info.GetDataNascimentoEmString(), height)
                    AddText(xgr, FieldsPositions.PosicaoFiliacao1DiplomadoParte1, _Info.Filiacao1DiplomadoParte1, height)
                    AddText(xgr, FieldsPositions.PosicaoFiliacao1DiplomadoParte2, _Info.Filiacao1DiplomadoParte2, height)
                    AddText(xgr, FieldsPositions.PosicaoFiliacao2Diplomado, _Info.Filiacao2Diplomado, height)
                    AddText(xgr, FieldsPositions.PosicaoDataDeConclusaoDia, _Info.DataDeConclusao.Dia, height)
                    AddText(xgr, FieldsPositions.PosicaoDataDeConclusaoMes, _Info.DataDeConclusao.Mes, height)
                    AddText(xgr, FieldsPositions.PosicaoDataDeConclusaoAno, _Info.DataDeConclusao.Ano, height)
                    AddText(xgr, FieldsPositions.PosicaoLivro, _Info.Livro, height)
                    AddText(xgr, FieldsPositions.PosicaoFolha, _Info.Folha, height)
                    AddText(xgr, FieldsPositions.PosicaoLocalidadeDiploma, _Info.LocalidadeDiploma, height)
                    AddText(xgr, FieldsPositions.PosicaoDiaDataDiploma, _Info.DataDoCertificado.Dia, height)
                    AddText(xgr, FieldsPositions.PosicaoMesDataDiploma, _Info.DataDoCertificado.Mes, height)
                    AddText(xgr, FieldsPositions.PosicaoAnoDataDiploma, _Info.DataDoCertificado.Ano, height)
                    AddText(xgr, FieldsPositions.PosicaoCargoCertificadorDiploma, _Info.CargoCertificado, height)
                End Using

                ' Passing False leaves the memory stream open after saving, so ToArray can copy
                ' the finished PDF.
                doc.Save(stream, False)
                byt = stream.ToArray()
            End Using
        End Using

        ' SendFile (or the bus) runs only after both Using blocks close, so the file is complete when
        ' delivered.
        If byt IsNot Nothing Then
            ' With send False the bytes are published with the session id and the file name split
            ' by Path, e.g. "Diploma.pdf" gives "Diploma" and ".pdf".
            If send Then SendFile(byt, fileName, DownloadContentType.application) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, byt, System.IO.Path.GetFileNameWithoutExtension(fileName), System.IO.Path.GetExtension(fileName), DownloadContentType.application))
        End If
        Return byt
    End Function

    ''' <summary>
    ''' Draws in black with the shared font at position.X and the Y that position.GetY computes from
    ''' the page height; Nothing or empty text is skipped, so absent data leaves its spot blank.
    ''' </summary>
    Private Sub AddText(ByVal gfx As XGraphics, position As Ponto2D, text As String, ByVal pageHeight As Single)
        If (Not String.IsNullOrEmpty(text)) Then
            gfx.DrawString(text, myfont, XBrushes.Black, position.X, position.GetY(pageHeight))
        End If
    End Sub

End Class
