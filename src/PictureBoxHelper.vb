' Sizes and places logo picture objects on Crystal Reports layouts.
' PictureBoxHelper.ConfigurePictureBox takes a BlobFieldObject and picks a configurator by page
' orientation. It then picks a layout method by the object's name prefix and applies the returned
' width, height and optional position to the object. Both configurator classes return the same
' fixed PictureBoxWidth by PictureBoxHeight size and, in the shown code, the same positions, so
' orientation only decides which class SelectPictureBoxConfigurator creates. A settings result
' with no Top or Left resizes the object but keeps its designed position.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

''' <summary>
''' Carries size and position from a configurator to ConfigurePictureBox; Top and Left are nullable
''' so a layout can set the size alone.
''' </summary>
Public Class PictureBoxSettings
    Implements IPictureBoxSettings

    Private _Width As Integer
    Private _Height As Integer
    Private _Top As Integer?
    Private _Left As Integer?

    Public Property Width As Integer Implements IPictureBoxSettings.Width
        Get
            Return _Width
        End Get
        Set(value As Integer)
            _Width = value
        End Set
    End Property

    Public Property Height As Integer Implements IPictureBoxSettings.Height
        Get
            Return _Height
        End Get
        Set(value As Integer)
            _Height = value
        End Set
    End Property

    Public Property Top As Integer? Implements IPictureBoxSettings.Top
        Get
            Return _Top
        End Get
        Set(value As Integer?)
            _Top = value
        End Set
    End Property

    Public Property Left As Integer? Implements IPictureBoxSettings.Left
        Get
            Return _Left
        End Get
        Set(value As Integer?)
            _Left = value
        End Set
    End Property

    ''' <summary>
    ''' Top and Left arrive as Double? because configurators compute them from Double widths. CType
    ''' to Integer? rounds to the nearest integer with halves going to even, so 4920.5 becomes 4920,
    ''' while Nothing stays Nothing.
    ''' </summary>
    Public Sub New(newWidth As Integer, newHeight As Integer, newTop As Double?, newLeft As Double?)
        Me.Width = newWidth
        Me.Height = newHeight
        Me.Top = CType(newTop, Integer?)
        Me.Left = CType(newLeft, Integer?)
    End Sub
End Class

''' <summary>
''' Every method returns the fixed logo size, and all but GetLogoRodape put Top at 0. Left is
''' derived from reportWidth and the page margins, in the same units as reportMargins.leftMargin.
''' </summary>
Public Class PictureBoxConfiguratorPortrait
    Implements IPictureBoxConfigurator

    Public Function GetLogoEsquerda(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoEsquerda
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportMargins.leftMargin)
    End Function

    Public Function GetLogoDireita(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoDireita
        ' Aligns the logo's right edge with reportWidth plus both margins: with reportWidth 10000
        ' and margins 500 and 500, Left = 10000 + 1000 - 2158 = 8842.
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportWidth + (reportMargins.leftMargin + reportMargins.rightMargin) - PictureBoxHelper.PictureBoxWidth)
    End Function

    Public Function GetLogoSoMinEduTra(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoSoMinEduTra
        ' Centres the logo on half the width plus both margins: with the same numbers, Left = 5000
        ' + 1000 - 1079 = 4921.
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportWidth / 2 + (reportMargins.leftMargin + reportMargins.rightMargin) - PictureBoxHelper.PictureBoxWidth / 2)
    End Function

    Public Function GetLogoMinTrabalho(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoMinTrabalho
        ' GetLogoMinTrabalho ends exactly at half the report width and GetLogoMinEducacao starts
        ' there, so the two logos sit side by side: with reportWidth 10000, their Left values are
        ' 2842 and 5000.
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportWidth / 2 - PictureBoxHelper.PictureBoxWidth)
    End Function

    Public Function GetLogoMinEducacao(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoMinEducacao
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportWidth / 2)
    End Function

    Public Function GetLogoRodape(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoRodape
        ' Nothing for Top and Left makes ConfigurePictureBox only resize footer logos and leave
        ' them where the report designer put them.
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, Nothing, Nothing)
    End Function
End Class

''' <summary>
''' Returns the same values as the portrait configurator for every logo; it is only chosen when
''' isLandscape is True.
''' </summary>
Public Class PictureBoxConfiguratorLandscape
    Implements IPictureBoxConfigurator

    Public Function GetLogoEsquerda(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoEsquerda
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportMargins.leftMargin)
    End Function

    Public Function GetLogoDireita(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoDireita
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportWidth + (reportMargins.leftMargin + reportMargins.rightMargin) - PictureBoxHelper.PictureBoxWidth)
    End Function

    Public Function GetLogoSoMinEduTra(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoSoMinEduTra
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportWidth / 2 + (reportMargins.leftMargin + reportMargins.rightMargin) - PictureBoxHelper.PictureBoxWidth / 2)
    End Function

    Public Function GetLogoMinTrabalho(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoMinTrabalho
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportWidth / 2 - PictureBoxHelper.PictureBoxWidth)
    End Function

    Public Function GetLogoMinEducacao(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoMinEducacao
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, 0, reportWidth / 2)
    End Function

    Public Function GetLogoRodape(reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings Implements IPictureBoxConfigurator.GetLogoRodape
        Return New PictureBoxSettings(PictureBoxHelper.PictureBoxWidth, PictureBoxHelper.PictureBoxHeight, Nothing, Nothing)
    End Function
End Class

Public Class PictureBoxHelper

    ''' <summary>
    ''' Fixed logo width used by both configurators inside their Left formulas, so changing it also
    ''' moves right-aligned and centred logos.
    ''' </summary>
    Public Shared ReadOnly Property PictureBoxWidth As Integer
        Get
            Return 2158
        End Get
    End Property

    Public Shared ReadOnly Property PictureBoxHeight As Integer
        Get
            Return 824
        End Get
    End Property

    ''' <summary>
    ''' Objects whose Name matches no known prefix get Nothing from SelectPictureBoxSettings and are
    ''' left completely unchanged.
    ''' </summary>
    Public Shared Sub ConfigurePictureBox(ByRef blobObject As BlobFieldObject, isLandscape As Boolean, reportWidth As Double, reportMargins As PageMargins)
        Dim settings As IPictureBoxSettings = SelectPictureBoxSettings(blobObject.Name, isLandscape, reportWidth, reportMargins)
        If settings IsNot Nothing Then
            ' CanGrow is switched on only around the size assignments and switched off afterwards,
            ' so any object that received settings ends with CanGrow disabled.
            blobObject.ObjectFormat.EnableCanGrow = True
            blobObject.Width = settings.Width
            blobObject.Height = settings.Height
            blobObject.ObjectFormat.EnableCanGrow = False
            ' Position is only overwritten when the layout supplies it, keeping the designed Left
            ' and Top for footer logos.
            If settings.Left.HasValue Then
                blobObject.Left = settings.Left.Value
            End If
            If settings.Top.HasValue Then
                blobObject.Top = settings.Top.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new stateless configurator is created on every call.
    ''' </summary>
    Private Shared Function SelectPictureBoxConfigurator(isLandscape As Boolean) As IPictureBoxConfigurator
        Dim configurator As IPictureBoxConfigurator
        If isLandscape Then
            configurator = New PictureBoxConfiguratorLandscape()
        Else
            configurator = New PictureBoxConfiguratorPortrait()
        End If
        Return configurator
    End Function

    Private Shared Function SelectPictureBoxSettings(ctrlName As String, isLandscape As Boolean, reportWidth As Double, reportMargins As PageMargins) As IPictureBoxSettings
        Dim settings As IPictureBoxSettings
        Dim configurator As IPictureBoxConfigurator = SelectPictureBoxConfigurator(isLandscape)
        ' Prefixes are checked in order with case-sensitive String.StartsWith and the first match
        ' wins; a Nothing name throws before any check. "SoMinisterioTrabalho" and
        ' "MinisterioEducacao2" share the centred layout, while "MinisterioEducacao1" starts at
        ' the half-width point.
        If ctrlName.StartsWith("EscolaEsquerda") Then
            settings = configurator.GetLogoEsquerda(reportWidth, reportMargins)
        ElseIf ctrlName.StartsWith("EscolaDireita") Then
            settings = configurator.GetLogoDireita(reportWidth, reportMargins)
        ElseIf ctrlName.StartsWith("SoMinisterioTrabalho") OrElse ctrlName.StartsWith("MinisterioEducacao2") Then
            settings = configurator.GetLogoSoMinEduTra(reportWidth, reportMargins)
        ElseIf ctrlName.StartsWith("MinisterioTrabalho") Then
            settings = configurator.GetLogoMinTrabalho(reportWidth, reportMargins)
        ElseIf ctrlName.StartsWith("MinisterioEducacao1") Then
            settings = configurator.GetLogoMinEducacao(reportWidth, reportMargins)
        ElseIf ctrlName.StartsWith("Rodape") OrElse ctrlName.StartsWith("POPH") Then
            settings = configurator.GetLogoRodape(reportWidth, reportMargins)
        Else
            settings = Nothing
        End If
        Return settings
    End Function

    ''' <summary>
    ''' Uses 1440 twips per inch and 2.54 cm per inch, so 1 cm gives about 566.93 twips.
    ''' </summary>
    Public Shared Function ConvertFromCmToTwip(valInCm As Double) As Double
        Return valInCm / 2.54 * 1440
    End Function
End Class
