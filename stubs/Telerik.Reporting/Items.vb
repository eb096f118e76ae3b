' Stand-in for the Telerik Reporting report items (text boxes, pictures, tables, sub-reports and
' sections). Each item keeps what the code gives it; the export reads it back.
Imports Telerik.Reporting.Drawing

Namespace Telerik.Reporting

    Public Class ReportItemBase
        Private ReadOnly pItems As ItemCollection

        Public Sub New()
            pItems = New ItemCollection(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property Parent As ReportItemBase

        Public ReadOnly Property Items As ItemCollection
            Get
                Return pItems
            End Get
        End Property

        ''' <summary>The report that holds this item, or Nothing.</summary>
        Public ReadOnly Property Report As Report
            Get
                Dim p As ReportItemBase = Me
                While p IsNot Nothing
                    If TypeOf p Is Report Then Return DirectCast(p, Report)
                    p = p.Parent
                End While
                Return Nothing
            End Get
        End Property
    End Class

    Public Class ReportItem
        Inherits ReportItemBase

        Public Property Location As PointU
        Public Property Size As SizeU
    End Class

    Public Class ItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of ReportItemBase)

        Private ReadOnly pOwner As ReportItemBase

        Public Sub New(owner As ReportItemBase)
            pOwner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As ReportItemBase)
            If item IsNot Nothing Then item.Parent = pOwner
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As ReportItemBase)
            If item IsNot Nothing Then item.Parent = pOwner
            MyBase.SetItem(index, item)
        End Sub

        Public Sub AddRange(items As IEnumerable(Of ReportItemBase))
            For Each i In items
                Add(i)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As ReportItemBase
            Get
                Return Me.FirstOrDefault(Function(x) x IsNot Nothing AndAlso String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        ''' <summary>Items with the given name, here and (when recursive) in the items' items.</summary>
        Public Function Find(name As String, recursive As Boolean) As ReportItemBase()
            Dim found As New List(Of ReportItemBase)
            FindInto(Me, name, recursive, found)
            Return found.ToArray()
        End Function

        Private Shared Sub FindInto(items As ItemCollection, name As String, recursive As Boolean, found As List(Of ReportItemBase))
            For Each i In items
                If i Is Nothing Then Continue For
                If String.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase) Then found.Add(i)
                If recursive Then FindInto(i.Items, name, True, found)
            Next
        End Sub
    End Class

    Public Class TextBox
        Inherits ReportItem

        Public Property Value As String = ""
        Public Property Format As String = ""
        Public Property CanGrow As Boolean = True
    End Class

    Public Class HtmlTextBox
        Inherits ReportItem

        Public Property Value As String = ""
    End Class

    Public Class PictureBox
        Inherits ReportItem

        ''' <summary>An image, a path or an expression, as given.</summary>
        Public Property Value As Object
    End Class

    Public Class SubReport
        Inherits ReportItem

        Public Property ReportSource As ReportSource
    End Class

    Public Class Table
        Inherits ReportItem

        Public Property DataSource As Object
    End Class

    Public Class Panel
        Inherits ReportItem
    End Class

    Public Class ReportSectionBase
        Inherits ReportItemBase

        Public Property Height As Unit
    End Class

    Public Class DetailSection
        Inherits ReportSectionBase
    End Class

    Public Class PageHeaderSection
        Inherits ReportSectionBase
    End Class

    Public Class PageFooterSection
        Inherits ReportSectionBase
    End Class

    Public Class ReportHeaderSection
        Inherits ReportSectionBase
    End Class

    Public Class ReportFooterSection
        Inherits ReportSectionBase
    End Class

    Public Class GroupHeaderSection
        Inherits ReportSectionBase
    End Class

    Public Class GroupFooterSection
        Inherits ReportSectionBase
    End Class

End Namespace
