' Stand-in for the Gizmox.WebGUI web forms framework: resource handles. A handle names an image that is read
' from the program's resources folder (the folder Resources beside the running program); a missing image is a
' plain placeholder that shows the image's name.

Imports System.Drawing
Imports System.IO

Namespace Gizmox.WebGUI.Common.Resources

    Public MustInherit Class ResourceHandle

        Private mobjImage As Image

        Protected Sub New(strName As String)
            Me.Name = strName
        End Sub

        ''' <summary>The name of the resource, a file name in the resources folder.</summary>
        Public ReadOnly Property Name As String

        ''' <summary>The program's resources folder.</summary>
        Public Shared ReadOnly Property ResourcesFolder As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources")
            End Get
        End Property

        ''' <summary>The file of the resource, or Nothing when the resources folder does not hold it.</summary>
        Public ReadOnly Property File As String
            Get
                If String.IsNullOrEmpty(Me.Name) OrElse Not Directory.Exists(ResourcesFolder) Then Return Nothing
                Dim strFile As String = Path.Combine(ResourcesFolder, Me.Name)
                If System.IO.File.Exists(strFile) Then Return strFile
                Dim arrFound As String() = Directory.GetFiles(ResourcesFolder, Path.GetFileName(Me.Name), SearchOption.AllDirectories)
                If arrFound.Length > 0 Then Return arrFound(0)
                Return Nothing
            End Get
        End Property

        ''' <summary>The image of the resource, read once; a blank placeholder when it cannot be read.</summary>
        Public Function ToImage() As Image
            If mobjImage Is Nothing Then mobjImage = LoadImage()
            Return mobjImage
        End Function

        Protected Overridable Function LoadImage() As Image
            Dim strFile As String = Me.File
            If strFile IsNot Nothing Then
                Try
                    Return Image.FromStream(New MemoryStream(System.IO.File.ReadAllBytes(strFile)))
                Catch ex As ArgumentException
                    ' not an image: the placeholder stands in
                End Try
            End If
            Return Placeholder(Path.GetFileNameWithoutExtension(If(Me.Name, "")))
        End Function

        ''' <summary>A plain placeholder drawn here that shows the text (a missing icon's name), so that buttons that show only their icon can be told apart; blank without a text.</summary>
        Protected Shared Function Placeholder(strText As String) As Image
            If String.IsNullOrEmpty(strText) Then Return New Bitmap(16, 16)
            ' One line per word of the name (Imprimir2020: Imprimir, 2020), so that it keeps to a small button.
            strText = System.Text.RegularExpressions.Regex.Replace(strText, "(?<=[a-z])(?=[A-Z0-9])", vbLf)
            Using objFont As New Font(FontFamily.GenericSansSerif, 8, GraphicsUnit.Pixel), objFormat As New StringFormat() With {.Alignment = StringAlignment.Center},
                  objMeasure As New Bitmap(1, 1), objMeasuring As Graphics = Graphics.FromImage(objMeasure)
                Dim objSize As Size = Size.Ceiling(objMeasuring.MeasureString(strText, objFont))
                Dim objImage As New Bitmap(objSize.Width + 2, objSize.Height + 2)
                Using objGraphics As Graphics = Graphics.FromImage(objImage)
                    objGraphics.Clear(Color.WhiteSmoke)
                    objGraphics.DrawRectangle(Pens.DarkGray, 0, 0, objImage.Width - 1, objImage.Height - 1)
                    objGraphics.DrawString(strText, objFont, Brushes.Black, New RectangleF(0, 1, objImage.Width, objImage.Height), objFormat)
                End Using
                Return objImage
            End Using
        End Function

        Public Overrides Function ToString() As String
            Return If(Me.File, Me.Name)
        End Function

        Public Shared Widening Operator CType(objHandle As ResourceHandle) As Image
            If objHandle Is Nothing Then Return Nothing
            Return objHandle.ToImage()
        End Operator

    End Class

    Public Class IconResourceHandle
        Inherits ResourceHandle

        Public Sub New(strName As String)
            MyBase.New(strName)
        End Sub

    End Class

    Public Class ImageResourceHandle
        Inherits ResourceHandle

        Private ReadOnly marrData As Byte()

        Public Sub New(strName As String)
            MyBase.New(strName)
        End Sub

        ''' <summary>An image given by its bytes.</summary>
        Public Sub New(arrData As Byte(), strName As String)
            MyBase.New(strName)
            marrData = arrData
        End Sub

        Protected Overrides Function LoadImage() As Image
            If marrData IsNot Nothing AndAlso marrData.Length > 0 Then
                Try
                    Return Image.FromStream(New MemoryStream(marrData))
                Catch ex As ArgumentException
                    ' not an image: the placeholder stands in
                End Try
            End If
            ' A picture given by its bytes (its name made up) names no icon: its placeholder is blank.
            If marrData IsNot Nothing Then Return Placeholder("")
            Return MyBase.LoadImage()
        End Function

    End Class

    ''' <summary>A resource of an assembly: its embedded resource of that name, else the file of the resources folder.</summary>
    Public Class AssemblyResourceHandle
        Inherits ResourceHandle

        Public Sub New(objType As Type, strName As String)
            MyBase.New(strName)
            Me.Type = objType
        End Sub

        Public ReadOnly Property Type As Type

        Protected Overrides Function LoadImage() As Image
            If Me.Type IsNot Nothing Then
                Dim objAssembly As Reflection.Assembly = Me.Type.Assembly
                Dim strResource As String = objAssembly.GetManifestResourceNames().FirstOrDefault(Function(n) n = Me.Name OrElse n.EndsWith("." & Me.Name))
                If strResource IsNot Nothing Then
                    Using objStream As Stream = objAssembly.GetManifestResourceStream(strResource)
                        Dim objBuffer As New MemoryStream()
                        objStream.CopyTo(objBuffer)
                        objBuffer.Position = 0
                        Try
                            Return Image.FromStream(objBuffer)
                        Catch ex As ArgumentException
                            ' not an image: fall back to the resources folder
                        End Try
                    End Using
                End If
            End If
            Return MyBase.LoadImage()
        End Function

    End Class

End Namespace
