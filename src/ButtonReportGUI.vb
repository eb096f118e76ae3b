' A web user control that wraps one report button, runs an action supplied by the caller when it
' is clicked, and offers Crystal Reports helpers that enlarge fonts, resize and centre logo
' picture boxes, and lay out subreport picture boxes. Callers supply the click action through
' SetActionToPrintClick and call the report helpers on their own ReportDocument before showing it.
' When the runtime type implements IHaveDadosSensiveis, the control works in a sensitive-data
' mode: the button text turns yellow, the tooltip gets a personal-data suffix, and a user without
' the matching permission gets a disabled button. RGPD_SetDados must run before RGPD_SaveLog,
' otherwise no log is written.
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions
Imports InovarServices
Imports i9.Services.Reports
Imports CrystalDecisions.Shared
Imports DL54
Imports MembershipRolesProfiles.RGPD
Imports MembershipRolesProfiles

Public Class ButtonReportGUI
    Inherits InovarMais.Core.Web.UserControlBase


#Region "PROPERTIES"
    ''' <summary>
    ''' Button and tooltip are WithEvents, so whenever InitializeComponent assigns a new button,
    ''' btn_Click is wired to that button.
    ''' </summary>
    Private WithEvents btn As Gizmox.WebGUI.Forms.Button
    Private WithEvents title As Gizmox.WebGUI.Forms.ToolTip
    Private btnClick As Action
    ''' <summary>
    ''' Set by AlteraNomeCertificacao; once it is set, it overrides any text later assigned through
    ''' ButtonText.
    ''' </summary>
    Private _novoNomeCertificacao As String
    ''' <summary>
    ''' True when the runtime type implements IHaveDadosSensiveis, so subclasses turn on
    ''' sensitive-data mode by implementing the interface.
    ''' </summary>
    Private _dadosSensiveis As Boolean
    ''' <summary>
    ''' Checked again in btn_Click, so the action is blocked for a user without permission even when
    ''' the click is raised in code.
    ''' </summary>
    Private _isBtnEnabled As Boolean = True
    ''' <summary>
    ''' The resize methods treat their maximum sizes as centimetres and turn them into pixels at 38
    ''' per centimetre, so 3.8 becomes 144.4 before rounding.
    ''' </summary>
    Public DefaultPictureBoxWidth As Double = 3.8
    Public DefaultPictureBoxHeight As Double = 1.45
    Public DefaultPictureBoxWidthPOPH As Double = 5.3
    Public DefaultPictureBoxHeightPOPH As Double = 1.45

#End Region


#Region "METHODS"

    ''' <summary>
    ''' Construction builds the button and tooltip and works out the sensitive-data flag from the
    ''' instance's actual type.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows(R) Form Designer.
        InitializeComponent()

    End Sub

    Private Sub InitializeComponent()
        btn = New Gizmox.WebGUI.Forms.Button()
        title = New Gizmox.WebGUI.Forms.ToolTip()
        SuspendLayout()
        btn.CustomTemplate = "Report"
        btn.Location = New System.Drawing.Point(0, 0)
        btn.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        btn.Name = "btPrint"
        Controls.Add(btn)
        Text = "ButtonReport"
        Size = New System.Drawing.Size(43, 25)
        ResumeLayout(False)

        Me._dadosSensiveis = ( _
                GetType(IHaveDadosSensiveis).IsAssignableFrom( _
                Me.GetType()))
    End Sub

    ''' <summary>
    ''' Aumenta em todos os objetos de texto e de campo do resultado de um report a sua dimensão de fonte
    ''' </summary>
    ''' <param name="reportDocument">O report do qual se quer aumentar todos os objetos de texto e de campo</param>
    ''' <param name="increaseSize">A dimensão a que queremos que aumente, por exemplo: 2, vai aumentar a fonte em 2</param>
    ''' <remarks></remarks>
    Sub IncreaseAllFontsSize(ByRef reportDocument As ReportDocument, increaseSize As Double)
        ' Iterate through ReportObjects
        For iCtr As Integer = 0 To reportDocument.ReportDefinition.ReportObjects.Count - 1

            ' Is the object a TextObject
            Dim reportObject As ReportObject = reportDocument.ReportDefinition.ReportObjects.Item(iCtr)

            ' Objects marked with the CSS class i9keepstyle keep their original font.
            If reportObject.ObjectFormat.CssClass <> "i9keepstyle" Then
                If TypeOf reportObject Is TextObject Then
                    Dim textObject As TextObject = DirectCast(reportObject, TextObject)
                    If Not textObject Is Nothing Then
                        ' Font sizes are added, not scaled: a 10-point text with increaseSize 2
                        ' becomes 12, whatever its first size was.
                        Dim newFont As Drawing.Font = New Drawing.Font(textObject.Font.FontFamily, textObject.Font.SizeInPoints + increaseSize, textObject.Font.Style, textObject.Font.Unit)
                        textObject.ApplyFont(newFont)
                    End If
                End If

                ' Is the object a FieldObject
                If TypeOf reportObject Is FieldObject Then
                    Dim fieldObject As FieldObject = DirectCast(reportObject, FieldObject)
                    If Not fieldObject Is Nothing Then
                        Dim newFont As Drawing.Font = New Drawing.Font(fieldObject.Font.FontFamily, fieldObject.Font.SizeInPoints + increaseSize, fieldObject.Font.Style, fieldObject.Font.Unit)
                        fieldObject.ApplyFont(newFont)
                    End If
                End If
            End If
        Next

        ' Is SubReportObject
        If reportDocument.IsSubreport = False AndAlso reportDocument.Subreports IsNot Nothing AndAlso reportDocument.Subreports.Count > 0 Then
            ' Recursion runs only from a top-level report, because a subreport reports IsSubreport
            ' as True, so nested subreports are processed one level deep.
            For iCtr As Integer = 0 To reportDocument.Subreports.Count - 1
                Dim subreport As ReportDocument = reportDocument.Subreports.Item(iCtr)
                IncreaseAllFontsSize(subreport, increaseSize)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Scales the width by the same ratio that brings the height down to maxHeight, e.g. height
    ''' 300, width 600, maxHeight 150 gives ratio 2 and the result (150, 300). Returns (height,
    ''' width).
    ''' </summary>
    Private Shared Function GetImageSizeWithRationBasedOnHeight(imgHeight As Integer, imgWidth As Integer, maxHeight As Integer) As Tuple(Of Integer, Integer)
        Dim currentRatio As Double = imgHeight / maxHeight
        Dim newWidth As Double = imgWidth / currentRatio
        Return Tuple.Create(Of Integer, Integer)(maxHeight, newWidth.ToInt_RoundedToNextValue)
    End Function

    ''' <summary>
    ''' Mirror of the height-based version: the width is fixed at maxWidth and the height shrinks by
    ''' the same ratio. It also returns (height, width).
    ''' </summary>
    Private Function GetImageSizeWithRationBasedOnWidth(imgHeight As Integer, imgWidth As Integer, maxWidth As Integer) As Tuple(Of Integer, Integer)
        Dim currentRatio As Double = imgWidth / maxWidth
        Dim newHeight As Double = imgHeight / currentRatio
        Return Tuple.Create(Of Integer, Integer)(newHeight.ToInt_RoundedToNextValue, maxWidth)
    End Function

    ''' <summary>
    ''' Fits an image inside a box given in centimetres and keeps its proportions. It only shrinks
    ''' and never enlarges. Example: an image 200 high and 400 wide, max 145 px high and 200 px
    ''' wide, becomes 145×290 after the height step, then 100×200 after the width step.
    ''' </summary>
    Private Function GetImageSizeWithRatio(img As Image, maxHeightCm As Double, maxWidthCm As Double) As Tuple(Of Integer, Integer)
        Dim maxHeight As Integer = (maxHeightCm * 38).ToInt_RoundedToNextValue
        Dim maxWidth As Integer = (maxWidthCm * 38).ToInt_RoundedToNextValue
        ' With no image, the whole box size is returned, in pixels.
        If img Is Nothing Then
            Return Tuple.Create(Of Integer, Integer)(maxHeight, maxWidth)
        End If

        Dim returnWidth As Integer = img.Width
        Dim returnHeight As Integer = img.Height
        If returnHeight > maxHeight Then
            Dim tup As Tuple(Of Integer, Integer) = GetImageSizeWithRationBasedOnHeight(returnHeight, returnWidth, maxHeight)
            returnHeight = tup.Item1
            returnWidth = tup.Item2
        End If

        If returnWidth > maxWidth Then
            Dim tup As Tuple(Of Integer, Integer) = GetImageSizeWithRationBasedOnWidth(returnHeight, returnWidth, maxWidth)
            returnHeight = tup.Item1
            returnWidth = tup.Item2
        End If

        Return Tuple.Create(Of Integer, Integer)(returnHeight, returnWidth)
    End Function

    ''' <summary>
    ''' Reads the image bytes from the first row only, so the table must have at least one row.
    ''' Returns Nothing when the column is missing or the value is empty.
    ''' </summary>
    Private Function GetImageFromDT(ByRef dt As DataTable, colName As String, maxHeight As Double, maxWidth As Double) As Byte()
        If Not dt.Columns.Contains(colName) Then
            Return Nothing
        End If

        Dim imgBytes As Byte() = dt.Rows(0).Try(Of Byte())(colName)
        If imgBytes Is Nothing OrElse imgBytes.Length = 0 Then
            Return Nothing
        End If
        ' Writes the bytes it read back into the same cell of the table it was given.
        dt.Rows(0)(colName) = imgBytes
        Return imgBytes
    End Function

    ''' <summary>
    ''' Redimensiona os logos (cabeçalho, pé de página ou testeira) dos reports a serem abertos mantendo a devida proporção e centraliza-os com o processamento poderão voltar a parecer disformes mas o seu posicionamento ajusta-se mantendo-se centrados. <br/>
    ''' </summary>
    ''' <param name="crReportDocument"></param>
    ''' <param name="dt">A dataTable onde</param>
    ''' <returns></returns>
    Public Function RedimensionaLogosSubReportsCrystal(ByRef crReportDocument As ReportDocument, dt As DataTable, maxHeight As Double, maxWidth As Double, maxHeightPOPH As Double, maxWidthPOPH As Double) As DataTable
        ' RedimensionaLogosCrystal makes its own copy of dt, and its returned table is not kept
        ' here; the call matters only for what it changes on the subreport's picture boxes.
        Dim newDt As DataTable = dt.Copy

        If crReportDocument.Subreports.Count = 0 Then
            Return newDt
        End If

        For iSubRep As Integer = 0 To crReportDocument.Subreports.Count - 1

            Dim subReport As ReportDocument = crReportDocument.Subreports.Item(iSubRep)

            ' Only header and footer subreports are touched, matched by name prefix regardless of
            ' case.
            If subReport.Name.ToLower.StartsWith("sub_cabecalho") OrElse subReport.Name.ToLower.StartsWith("sub_rodape") Then
                Me.RedimensionaLogosCrystal(subReport, dt, maxHeight, maxWidth, maxHeightPOPH, maxWidthPOPH)
            End If
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Redimensiona os logos (cabeçalho, pé de página ou testeira) dos reports a serem abertos mantendo a devida proporção e centraliza-os com o processamento poderão voltar a parecer disformes mas o seu posicionamento ajusta-se mantendo-se centrados. <br/>
    ''' </summary>
    ''' <param name="crReportDocument"></param>
    ''' <param name="dt">A dataTable, onde as imagens em bytes serão alteradas para imagens redimensionadas</param>
    ''' <returns></returns>
    Public Function RedimensionaLogosSubReportsProfissional(ByRef crReportDocument As ReportDocument, dt As DataTable, maxHeight As Double, maxWidth As Double, maxHeightPOPH As Double, maxWidthPOPH As Double) As DataTable
        Dim newDt As DataTable = dt.Copy

        ' Processing order of the logo columns. Each column is also a key in the map below.
        Dim logosColumns As New List(Of String)
        logosColumns.Add("EscolaEsquerda")
        logosColumns.Add("MinisterioEducacao")
        logosColumns.Add("SoMinisterioEducacao")
        logosColumns.Add("MinisterioTrabalho")
        logosColumns.Add("SoMinisterioTrabalho")
        logosColumns.Add("EscolaDireita")
        logosColumns.Add("Rodape")
        logosColumns.Add("POPH")

        ' Maps a data column to the name prefix of its picture box, e.g. column MinisterioEducacao
        ' sizes the object whose name starts with MinisterioEducacao1.
        Dim dcLogoColumnPictureBoxCrystal As New Dictionary(Of String, String)
        dcLogoColumnPictureBoxCrystal.Add("EscolaEsquerda", "EscolaEsquerda")
        dcLogoColumnPictureBoxCrystal.Add("MinisterioEducacao", "MinisterioEducacao1")
        dcLogoColumnPictureBoxCrystal.Add("SoMinisterioEducacao", "MinisterioEducacao2")
        dcLogoColumnPictureBoxCrystal.Add("MinisterioTrabalho", "MinisterioTrabalho")
        dcLogoColumnPictureBoxCrystal.Add("SoMinisterioTrabalho", "SoMinisterioTrabalho")
        dcLogoColumnPictureBoxCrystal.Add("EscolaDireita", "EscolaDireita")
        dcLogoColumnPictureBoxCrystal.Add("Rodape", "Rodape")
        dcLogoColumnPictureBoxCrystal.Add("POPH", "POPH")

        If crReportDocument.Subreports.Count = 0 Then
            Return newDt
        End If

        For iSubRep As Integer = 0 To crReportDocument.Subreports.Count - 1

            Dim subReport As ReportDocument = crReportDocument.Subreports.Item(iSubRep)
            If subReport.Name.ToLower.StartsWith("sub_cabecalho") OrElse subReport.Name.ToLower.StartsWith("sub_rodape") Then
                ' Picture boxes marked i9keepstyle are left out, so they keep their designed size.
                Dim blobFieldObjects As List(Of BlobFieldObject) = Me.GetBlobFieldObjects(subReport.ReportDefinition.ReportObjects)
                RedimensionaLogosSubReportsProfissional(logosColumns, dcLogoColumnPictureBoxCrystal, blobFieldObjects, newDt, maxHeight, maxWidth, maxHeightPOPH, maxWidthPOPH)
            End If
        Next

        Return newDt
    End Function

    ''' <summary>
    '''Aumenta em todos os objetos de imagem colocando-os redimensionados mantendo a proporção e centrados
    ''' </summary>
    ''' <param name="logosColumns"></param>
    ''' <param name="newDt"></param>
    ''' <remarks></remarks>
    Private Sub RedimensionaLogosSubReportsProfissional(ByRef logosColumns As List(Of String), ByRef dcLogoColumnPictureBoxCrystal As Dictionary(Of String, String), ByRef blobFieldObjects As List(Of BlobFieldObject), ByRef newDt As DataTable, maxHeight As Double, maxWidth As Double, maxHeightPOPH As Double, maxWidthPOPH As Double)
        ' Any empty input leaves the report unchanged.
        If logosColumns Is Nothing OrElse Not logosColumns.Any() OrElse dcLogoColumnPictureBoxCrystal Is Nothing OrElse Not dcLogoColumnPictureBoxCrystal.Any OrElse blobFieldObjects Is Nothing OrElse Not blobFieldObjects.Any Then
            Return
        End If

        For Each logoColumn In logosColumns
            Dim pictureBoxCrystal As String = ""
            If Not dcLogoColumnPictureBoxCrystal.TryGetValue(logoColumn, pictureBoxCrystal) Then
                Continue For
            End If

            ' Picks the first blob object whose name starts with the mapped prefix, ignoring case.
            ' Only one box per logo column is resized.
            Dim blobObjBem As BlobFieldObject = blobFieldObjects.FirstOrDefault(Function(x) x.Name.ToLower.StartsWith(pictureBoxCrystal.ToLower))
            If blobObjBem Is Nothing Then
                Continue For
            End If

            Dim imgBytes As Byte() = GetImageFromDT(newDt, logoColumn, maxHeight, maxWidth)
            If imgBytes Is Nothing OrElse imgBytes.Length = 0 Then
                Continue For
            End If

            Dim img As Image = imgBytes.ToImage()
            ' The POPH logo has its own size limits. Every other logo uses maxHeight and maxWidth.
            Dim size As Tuple(Of Integer, Integer) = GetImageSizeWithRatio(img, If(logoColumn = "POPH", maxHeightPOPH, maxHeight), If(logoColumn = "POPH", maxWidthPOPH, maxWidth))
            If img IsNot Nothing Then img.Dispose()
            ' Pixels are turned into twips at 15 per pixel (1440 twips per inch over 96 pixels per
            ' inch), so 100 px becomes 1500 twips.
            Dim newHeight As Integer = size.Item1 * 15
            Dim newWidth As Integer = size.Item2 * 15
            ' Keeps the box centred on its old position: shrinking the width from 3000 to 2000
            ' twips moves Left right by 500. A wider result moves it left.
            blobObjBem.Left += (blobObjBem.Width - newWidth) \ 2
            ' CanGrow is switched on only while the height and width are assigned, then switched
            ' off again.
            blobObjBem.ObjectFormat.EnableCanGrow = True
            blobObjBem.Height = newHeight
            blobObjBem.Width = newWidth
            blobObjBem.ObjectFormat.EnableCanGrow = False
        Next
    End Sub

    ''' <summary>
    ''' Pass ignoreI9KeepStyleCssClass True to include objects marked i9keepstyle as well.
    ''' </summary>
    Private Function GetBlobFieldObjects(reportObjects As ReportObjects, Optional ignoreI9KeepStyleCssClass As Boolean = False) As List(Of BlobFieldObject)
        GetBlobFieldObjects = New List(Of BlobFieldObject)
        ' Iterate through ReportObjects
        For iCtr As Integer = 0 To reportObjects.Count - 1
            Dim reportObject As ReportObject = reportObjects.Item(iCtr)

            If ignoreI9KeepStyleCssClass OrElse reportObject.ObjectFormat.CssClass <> "i9keepstyle" Then
                If TypeOf reportObject Is BlobFieldObject Then
                    GetBlobFieldObjects.Add(DirectCast(reportObject, BlobFieldObject))
                End If
            End If
        Next
    End Function

    ''' <summary>
    '''Aumenta em todos os objetos de imagem colocando-os redimensionados mantendo a proporção e centrados
    ''' </summary>
    ''' <param name="crReportDocument"></param>
    ''' <param name="dt"></param>
    ''' <param name="maxHeight"></param>
    ''' <remarks></remarks>
    Public Function RedimensionaLogosCrystal(ByRef crReportDocument As ReportDocument, dt As DataTable, maxHeight As Double, maxWidth As Double, maxHeightPOPH As Double, maxWidthPOPH As Double) As DataTable
        ' All non-POPH picture boxes are sized from one image, chosen in the order EscolaDireita,
        ' EscolaEsquerda, EscolaCentro. The POPH box is sized from its own image.
        Dim newDt As DataTable = dt.Copy
        Dim imgD As Byte() = GetImageFromDT(newDt, "EscolaDireita", maxHeight, maxWidth)
        Dim imgE As Byte() = GetImageFromDT(newDt, "EscolaEsquerda", maxHeight, maxWidth)
        Dim imgC As Byte() = GetImageFromDT(newDt, "EscolaCentro", maxHeight, maxWidth)
        Dim imgP As Byte() = GetImageFromDT(newDt, "POPH", maxHeightPOPH, maxWidthPOPH)
        Dim img As Image = Nothing
        If imgD IsNot Nothing AndAlso imgD.Length > 0 Then
            img = imgD.ToImage()
        ElseIf imgE IsNot Nothing AndAlso imgE.Length > 0 Then
            img = imgE.ToImage()
        ElseIf imgC IsNot Nothing AndAlso imgC.Length > 0 Then
            img = imgC.ToImage()
        End If

        ' With neither a school image nor a POPH image, the report is left as it is.
        If img Is Nothing AndAlso (imgP Is Nothing OrElse imgP.Length = 0) Then
            Return newDt
        End If

        ' Iterate through ReportObjects
        For iCtr As Integer = 0 To crReportDocument.ReportDefinition.ReportObjects.Count - 1
            Dim reportObject As ReportObject = crReportDocument.ReportDefinition.ReportObjects.Item(iCtr)

            If reportObject.ObjectFormat.CssClass <> "i9keepstyle" Then
                ' Is the object a BlobFieldObject
                If TypeOf reportObject Is BlobFieldObject Then
                    Dim blobObj As BlobFieldObject = DirectCast(reportObject, BlobFieldObject)
                    If Not blobObj Is Nothing Then
                        Dim imageForUse As Image = Nothing
                        ' The name must equal POPH exactly, including case, unlike the prefix
                        ' match in RedimensionaLogosSubReportsProfissional.
                        If blobObj.Name = "POPH" Then
                            If imgP Is Nothing OrElse imgP.Length = 0 Then
                                Continue For
                            Else
                                imageForUse = imgP.ToImage()
                            End If
                        Else
                            If img Is Nothing Then
                                Continue For
                            Else
                                imageForUse = img
                            End If
                        End If
                        Dim size As Tuple(Of Integer, Integer) = GetImageSizeWithRatio(imageForUse, If(blobObj.Name = "POPH", maxHeightPOPH, maxHeight), If(blobObj.Name = "POPH", maxWidthPOPH, maxWidth))
                        Dim newHeight As Integer = size.Item1 * 15
                        Dim newWidth As Integer = size.Item2 * 15
                        ' Same centring and twip conversion as the subreport version: Left moves
                        ' by half the width change.
                        blobObj.Left += (blobObj.Width - newWidth) \ 2
                        blobObj.ObjectFormat.EnableCanGrow = True
                        blobObj.Height = newHeight
                        blobObj.Width = newWidth
                        blobObj.ObjectFormat.EnableCanGrow = False
                    End If
                End If
            End If
        Next

        Return newDt
    End Function

    ''' <summary>
    ''' Every subreport gets the same usable width and the parent report's margins: 38.7 cm in
    ''' landscape, otherwise 19 cm, turned into twips by PictureBoxHelper.
    ''' </summary>
    Public Sub RedimensionaPictureBoxsSubReports(ByRef crReportDocument As ReportDocument)
        If crReportDocument.Subreports.Count = 0 Then Exit Sub

        Dim isLandscape As Boolean = crReportDocument.PrintOptions.PaperOrientation = PaperOrientation.Landscape
        Dim reportWidth As Double = If(isLandscape, PictureBoxHelper.ConvertFromCmToTwip(38.7), PictureBoxHelper.ConvertFromCmToTwip(19))
        For iSubRep As Integer = 0 To crReportDocument.Subreports.Count - 1
            Dim crSubreportDocument As ReportDocument = crReportDocument.Subreports.Item(iSubRep)
            RedimensionaPictureBoxsReportDocuments(crSubreportDocument, isLandscape, reportWidth, crReportDocument.PrintOptions.PageMargins)
        Next
    End Sub

    Private Sub RedimensionaPictureBoxsReportDocuments(ByRef crReportDocument As ReportDocument, isLandscape As Boolean, reportWidth As Double, reportMargins As PageMargins)
        ' Iterate through ReportObjects
        For iCtr As Integer = 0 To crReportDocument.ReportDefinition.ReportObjects.Count - 1
            ' Is the object a BlobFieldObject
            Dim reportObject As ReportObject = crReportDocument.ReportDefinition.ReportObjects.Item(iCtr)
            ' Every blob object is configured here, including those marked i9keepstyle.
            If TypeOf reportObject Is BlobFieldObject Then
                Dim blobObj As BlobFieldObject = DirectCast(reportObject, BlobFieldObject)
                If Not blobObj Is Nothing Then
                    Call PictureBoxHelper.ConfigurePictureBox(blobObj, isLandscape, reportWidth, reportMargins)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' In sensitive-data mode, a user without the personal-data permission gets a disabled button
    ''' and its click handler removed.
    ''' </summary>
    Private Sub ButtonReportGUI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Me._dadosSensiveis = True Then
            ' Configura a cor do botão para dados sensíveis
            Call SetEstiloDadosSensiveis()

            ' Valida se utilizador tem autorização com perfil regra "ACEDER_DADOS_PESSOAIS"
            Me._isBtnEnabled = SessionHelper.GetFromSession.User.Pode_AcederDadosSensiveis
            If Me._isBtnEnabled = False Then
                Me.btn.Enabled = False
                RemoveHandler Me.btn.Click, AddressOf Me.btn_Click
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting a template reapplies the yellow sensitive-data colour after the template changes.
    ''' </summary>
    Public Property ButtonCustomTemplate() As String
        Get
            Return Me.btn.CustomTemplate
        End Get
        Set(sValue As String)
            Me.btn.CustomTemplate = sValue

            If Me._dadosSensiveis = True Then
                ' Configura a cor do botão para dados sensíveis
                Call SetEstiloDadosSensiveis()
            End If
        End Set
    End Property

    Public Property ButtonText() As String
        Get
            Return Me.btn.Text
        End Get
        Set(sValue As String)
            ' After AlteraNomeCertificacao, any value passed in is ignored and the certification
            ' name is shown instead.
            If Not IsNothing(_novoNomeCertificacao) Then
                Me.btn.Text = _novoNomeCertificacao
            Else
                Me.btn.Text = sValue
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the button and tooltip from scratch, so text, tooltip and template set earlier are
    ''' lost. Set ButtonText afterwards for the new name to appear.
    ''' </summary>
    Public Sub AlteraNomeCertificacao(novoNome As String)
        _novoNomeCertificacao = novoNome
        Controls.Remove(btn)
        InitializeComponent()
    End Sub

    Public Property ButtonToolTip() As String
        Get
            Return title.GetToolTip(btn)
        End Get
        Set(sValue As String)

            ' In sensitive-data mode the tooltip shows the given text followed by " (dados
            ' pessoais)".
            Dim preValue As String = sValue
            If Me._dadosSensiveis = True Then
                ' Apresenta indicação de acção envolve dados pessoais
                preValue = sValue & " (dados pessoais)"
            End If

            title.SetToolTip(btn, preValue)
        End Set
    End Property

    ''' <summary>
    ''' Stores the action run on each permitted click, replacing any earlier one. Nothing runs until
    ''' one is set.
    ''' </summary>
    Public Sub SetActionToPrintClick(action As Action)
        btnClick = action
    End Sub

    ''' <summary>
    ''' Styler.ForceApply is called after the template is set so that the template is applied to
    ''' this button.
    ''' </summary>
    Public Sub SetCustomTemplate(template As String)
        Me.ButtonCustomTemplate = template

        ' Aplica novamente o template a este botão (peculiariedades do método anterior)
        Call InovarMais.Core.Web.Style.Styler.ForceApply(btn)
    End Sub

    Private Sub SetEstiloDadosSensiveis()
        ' Configura a cor do botão para dados sensíveis
        Me.btn.ForeColor = Drawing.Color.Yellow
    End Sub

    ''' <summary>
    ''' Raises the click through the button, so the same permission and null checks in btn_Click
    ''' apply.
    ''' </summary>
    Public Sub PerformClick()
        btn.PerformClick()
    End Sub

    Private Sub btn_Click(sender As Object, e As EventArgs) Handles btn.Click
        ' Runs the action only when one was set and the user may use the button.
        If btnClick IsNot Nothing AndAlso _isBtnEnabled Then btnClick()
    End Sub

#End Region


#Region "RGPD IMPlEMENTATION - Para dados sensíveis"

    ''' <summary>
    ''' Set by RGPD_SetDados and read by RGPD_SaveLog to build each log entry.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Define os dados necessários para registo de log RGPD
    ''' </summary>
    ''' <param name="entidadeUser"></param>
    Protected Sub RGPD_SetDados(entidadeUser As RGPD_LOG_Entidade, nomeRelatorio As String)
        ' The caller's IP is captured when RGPD_SetDados runs, not when the log is saved.
        Me._entUtilizador = entidadeUser
        Me._ip = UI.General.GetCallerIP(Me)
        Me._vista = nomeRelatorio
    End Sub

    Protected Sub RGPD_SaveLog(titularesDados As List(Of RGPD_LOG_Entidade), detalhes As List(Of String))
        ' Nothing is logged until RGPD_SetDados has supplied the acting user, or when there are no
        ' data subjects.
        If Me._entUtilizador Is Nothing OrElse Not titularesDados.HasItems Then
            Return
        End If

        ' One log entry covers all data subjects and details passed in this call.
        Dim entARGPD As RGPD_LOG = RGPD_Helper.BuildLog(Me._ip, Me._vista, titularesDados, detalhes, Me._entUtilizador)
        Call RGPD_Helper.SaveRGPDLog(entARGPD)
    End Sub

#End Region
    Private Sub ButtonReportGUI_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        ' Drops the stored action when the control is disposed, so it no longer holds a reference
        ' to it.
        Me.btnClick = Nothing
    End Sub
End Class
