' Builds a two-page secondary diploma PDF from a DTODiplomaSecundario. The front page carries the
' school, management body, student identity document, course, mean, book and issue data at the
' Front coordinates of a DiplonaMOD0026. The back page lists the course units with their grades at
' the Back coordinates. GetDicOfSpitedString wraps the course name onto two lines, and the Y of
' each unit row is read by reflection from numbered properties of Back. Create_Common builds the
' file and always sends it as a download; the logging Create then saves an RGPD access log.
Imports System.IO
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs.Diplomas
Imports InovarServices.DALDTOs.Diplomas.Curso
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Public Class DiplomaPrinterMOD0026
    Inherits InovarMais.Core.Web.UserControlBase

    Private _FieldsPositions As DiplonaMOD0026
    Private _Info As DTODiplomaSecundario
    ReadOnly myfont As XFont = New XFont("Helvetica", 10, XFontStyle.Regular, New XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.Unicode, PdfFontEmbedding.Always))
    Const NumeroMaxLinhaCurso As Integer = 40
    Private sUtils As InovarServices.GLOBAL_.UtilService = New InovarServices.GLOBAL_.UtilService()

    Public Property FieldsPositions As DiplonaMOD0026
        Get
            Return Me._FieldsPositions
        End Get
        Set(value As DiplonaMOD0026)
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

    Public Sub New(ByVal fieldsPositions As DiplonaMOD0026, ByVal infoDiplona As DTODiplomaSecundario)
        Me._FieldsPositions = fieldsPositions
        Me._Info = infoDiplona
    End Sub

    ''' <summary>
    ''' The log is saved after the file is sent and lists the birth date and the identity document
    ''' as the personal data recorded.
    ''' </summary>
    Public Sub Create(nomeDiploma As String, fkAluno As Integer, ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        Create_Common(nomeDiploma)

        'Save RGPD log
        SaveRGPDLog(fkAluno, ip, modulo, vista, entUtilizador)
    End Sub

    Private Sub SaveRGPDLog(fkAluno As Integer, ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        Dim entAluno = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(New List(Of Integer) From {fkAluno}).FirstOrDefault
        If entAluno IsNot Nothing Then
            Dim log = RGPD_Helper.BuildLog(ip, vista, entAluno, New List(Of String) From {"Data de nascimento", "Doc. Ident"}, entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

    <Obsolete("Usar metodo com log RGPD")>
    Public Sub Create(nomeDiploma As String)
        Create_Common(nomeDiploma)
    End Sub

    Private Sub Create_Common(fileName As String)
        Dim byt As Byte() = Nothing

        Using stream = New System.IO.MemoryStream()
            Using doc As PdfDocument = New PdfDocument(stream)
                Dim margin As Single = 10
                Dim page As PdfPage = doc.AddPage()
                ' Both pages get a 10-unit trim margin on the top, left and right and none at the
                ' bottom.
                page.TrimMargins.All = margin
                page.TrimMargins.Bottom = 0
                Dim page2 As PdfPage = doc.AddPage()
                page2.TrimMargins.All = margin
                page2.TrimMargins.Bottom = 0

                ' The front page height also serves for every Y on the back page.
                Dim height As XUnit = page.Height

                Using xgr As XGraphics = XGraphics.FromPdfPage(page)
                    AddText(xgr, FieldsPositions.Front.PosicaoNomeEscola, Info.Escola, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoNomeAdministrativo, Info.OrgaoDeGestao.Nome, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoCargoAdministrativo, Info.OrgaoDeGestao.Cargo, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoNomeDiplomado, Info.Diplomado.Nome, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoNumeroBIDiploma, Info.Diplomado.NumeroBI, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoDataBIDiploma, Info.Diplomado.DataEmissaoBI, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoLocalBIDiploma, Info.Diplomado.LocalEmissaoBI, height)

                    AddText(xgr, FieldsPositions.Front.PosicaoAnoConclusaoDiplomado, Info.Curso.AnoConclusao, height)

                    ' Splits the course name into keys 1 and 2. A name that is Nothing yields two
                    ' empty lines; a name with no space goes whole on line 1.
                    Dim stringWelltoPrint = GetDicOfSpitedString(If(Info.Curso.Nome, "").Replace(" (DEC. LEI 272/2007)", "").Replace(" (DEC. LEI 139/2012)", ""))
                    AddText(xgr, FieldsPositions.Front.PosicaoCursoDiplomaLinha1, stringWelltoPrint(1), height)
                    AddText(xgr, FieldsPositions.Front.PosicaoCursoDiplomaLinha2, stringWelltoPrint(2).Replace(" (DEC. LEI 272/2007)", "").Replace(" (DEC. LEI 139/2012)", ""), height)

                    AddText(xgr, FieldsPositions.Front.PosicaoAreaDiploma, Info.Curso.Area, height)
                    ' The mean is printed twice: once as given and once as the text
                    ' sUtils.PorExtenso2 returns for it.
                    AddText(xgr, FieldsPositions.Front.PosicaoMediaNumericaDiploma, Info.Curso.Media, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoMediaTextoDiploma, sUtils.PorExtenso2(Info.Curso.Media), height)

                    AddText(xgr, FieldsPositions.Front.PosicaoLivro, Info.Livro, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoFolha, Info.Folha, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoLocalidadeDiploma, Info.Emissao.Local, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoDiaDataDiploma, Info.Emissao.Dia, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoMesDataDiploma, Info.Emissao.Mes, height)
                    AddText(xgr, FieldsPositions.Front.PosicaoAnoDataDiploma, Info.Emissao.Ano, height)
                    ' The certifier position reuses the management body's role, the same value
                    ' drawn at PosicaoCargoAdministrativo.
                    AddText(xgr, FieldsPositions.Front.PosicaoCargoCertificadorDiploma, Info.OrgaoDeGestao.Cargo, height)
                End Using

                Using xgr2 As XGraphics = XGraphics.FromPdfPage(page2)
                    ' Each component list is paired with its own row coordinates: 6 rows for
                    ' general, 8 for specific and 12 for technical training.
                    AddText(xgr2, height, Info.Curso.ComponenteGeral, GetDiccordenadasGeral())
                    AddText(xgr2, height, Info.Curso.ComponenteEspecifica, GetDiccordenadasEspecifica())
                    AddText(xgr2, height, Info.Curso.ComponenteTecnica, GetDiccordenadasTecnologica())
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
    ''' Row i of the list (1-based) is drawn at Y dic(i), with the unit name at Back.PosicaoXUm, the
    ''' grade at PosicaoXDois and the PorExtenso2 text at PosicaoXTres. The list must not hold more
    ''' rows than dic has keys, because dic(i) throws KeyNotFoundException for a missing row.
    ''' </summary>
    Private Sub AddText(ByVal gfx As XGraphics, ByVal pageHeight As Single, l As List(Of LinhaComponente), dic As Dictionary(Of Integer, Single))
        Dim tot = l.Count
        For i = 1 To tot
            AddText(gfx, New Ponto2D(FieldsPositions.Back.PosicaoXUm, dic(i)), l(i - 1).UnidadeCuricular, pageHeight)

            Dim txtPos2 = l(i - 1).Nota
            ' A row without a grade shows only its unit name; a non-numeric grade is printed as
            ' is, and its third column stays blank because AddText skips the empty string.
            If (Not String.IsNullOrEmpty(txtPos2)) Then
                AddText(gfx, New Ponto2D(FieldsPositions.Back.PosicaoXDois, dic(i)), txtPos2, pageHeight)

                Dim txtPos3 As String = ""
                If (IsNumeric(txtPos2)) Then
                    txtPos3 = sUtils.PorExtenso2(txtPos2)
                End If
                AddText(gfx, New Ponto2D(FieldsPositions.Back.PosicaoXTres, dic(i)), txtPos3, pageHeight)
            End If
        Next
    End Sub

    Private Function GetDicOfSpitedString(str As String) As Dictionary(Of Integer, String)
        Dim ret As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        ret(1) = ""
        ret(2) = ""

        If str Is Nothing Then Return ret
        If Not str.Contains(" ") Then
            ret(1) = " " + str
            Return ret
        End If

        Dim words = str.Split(" ")
        Dim n = 1
        For Each w As String In words
            Dim s = ret(n) + " " + w
            If n = 1 AndAlso s.Length > NumeroMaxLinhaCurso Then
                n = 2
            End If
            ret(n) += " " + w
        Next

        Return ret
    End Function

    Private Function GetDiccordenadasGeral()
        Dim ret As Dictionary(Of Integer, Single) = New Dictionary(Of Integer, Single)

        For i = 1 To 6
            Dim cod = "ComponenteFormacaoGeral" + (i).ToString()
            ' Properties ComponenteFormacaoGeral1 to 6 must exist on the Back type, since
            ' GetProperty returns Nothing for a missing name and GetValue then fails; each value
            ' becomes the Y of that row.
            Dim pi As Reflection.PropertyInfo = FieldsPositions.Back.[GetType]().GetProperty(cod)
            ret(i) = pi.GetValue(FieldsPositions.Back, Nothing)
        Next

        Return ret
    End Function

    Private Function GetDiccordenadasEspecifica()
        Dim ret As Dictionary(Of Integer, Single) = New Dictionary(Of Integer, Single)

        For i = 1 To 8
            Dim cod = "ComponenteFormacaoEspecifica" + (i).ToString()
            Dim pi As Reflection.PropertyInfo = FieldsPositions.Back.[GetType]().GetProperty(cod)
            ret(i) = pi.GetValue(FieldsPositions.Back, Nothing)
        Next

        Return ret
    End Function

    Private Function GetDiccordenadasTecnologica()
        Dim ret As Dictionary(Of Integer, Single) = New Dictionary(Of Integer, Single)

        For i = 1 To 12
            Dim cod = "ComponenteFormacaoTecnica" + (i).ToString()
            Dim pi As Reflection.PropertyInfo = FieldsPositions.Back.[GetType]().GetProperty(cod)
            ret(i) = pi.GetValue(FieldsPositions.Back, Nothing)
        Next

        Return ret
    End Function

End Class
