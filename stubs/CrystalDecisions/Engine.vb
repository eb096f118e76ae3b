' Stand-in for the Crystal Reports engine: a report document keeps what the code gives it (data
' sources, formula fields, parameters, report objects, sub-reports) and its export writes that
' content through the shared report writer of the Telerik Reporting stand-in.
Imports System.IO
Imports CrystalDecisions.Shared
Imports Telerik.Reporting.Processing

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Implements IDisposable

        Private pName As String
        Private pIsSubreport As Boolean
        Private ReadOnly pSubreports As New Subreports()
        Private ReadOnly pDefinition As New ReportDefinition()
        Private ReadOnly pDataDefinition As New DataDefinition()
        Private ReadOnly pDatabase As New Database()
        Private ReadOnly pPrintOptions As New PrintOptions()
        Private ReadOnly pParameters As New List(Of KeyValuePair(Of String, Object))

        ''' <summary>The data fields the layout shows, as its template places them; Nothing shows every column of a table.</summary>
        Protected Property Campos As String()

        ''' <summary>The report's name; by default the name of its class.</summary>
        Public Property Name As String
            Get
                Return If(pName, Me.GetType().Name)
            End Get
            Set(value As String)
                pName = value
            End Set
        End Property

        Public ReadOnly Property IsSubreport As Boolean
            Get
                Return pIsSubreport
            End Get
        End Property

        Friend Sub MarkAsSubreport()
            pIsSubreport = True
        End Sub

        Public ReadOnly Property Subreports As Subreports
            Get
                Return pSubreports
            End Get
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return pDefinition
            End Get
        End Property

        Public ReadOnly Property DataDefinition As DataDefinition
            Get
                Return pDataDefinition
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return pDatabase
            End Get
        End Property

        Public ReadOnly Property PrintOptions As PrintOptions
            Get
                Return pPrintOptions
            End Get
        End Property

        ''' <summary>A DataSet fills the tables by name (or in order); anything else is the first table's data.</summary>
        Public Sub SetDataSource(dataSource As Object)
            If TypeOf dataSource Is DataSet Then
                Dim ds = DirectCast(dataSource, DataSet)
                For i = 0 To ds.Tables.Count - 1
                    Dim t = ds.Tables(i)
                    Dim target = pDatabase.Tables.Find(t.TableName)
                    If target Is Nothing Then target = pDatabase.Tables(i)
                    target.SetDataSource(t)
                Next
            Else
                pDatabase.Tables(0).SetDataSource(dataSource)
            End If
        End Sub

        Public Sub SetParameterValue(name As String, value As Object)
            pParameters.RemoveAll(Function(x) String.Equals(x.Key, name, StringComparison.OrdinalIgnoreCase))
            pParameters.Add(New KeyValuePair(Of String, Object)(name, value))
        End Sub

        Public Sub SetParameterValue(index As Integer, value As Object)
            If index < pParameters.Count Then
                pParameters(index) = New KeyValuePair(Of String, Object)(pParameters(index).Key, value)
            Else
                SetParameterValue("Parameter" & (index + 1).ToString(), value)
            End If
        End Sub

        Public Sub SetParameterValue(name As String, value As Object, subreport As String)
            pSubreports(subreport).SetParameterValue(name, value)
        End Sub

        Public Function ExportToStream(formatType As ExportFormatType) As Stream
            Return New MemoryStream(Export(formatType))
        End Function

        Public Sub ExportToDisk(formatType As ExportFormatType, fileName As String)
            File.WriteAllBytes(fileName, Export(formatType))
        End Sub

        ''' <summary>
        ''' The export does not render a laid-out report as Crystal Reports does. It only writes
        ''' lines of text: the name, the texts, the formula fields, the parameters and the data
        ''' rows. Paper orientation is the only print option it passes on.
        ''' </summary>
        Private Function Export(formatType As ExportFormatType) As Byte()
            Dim content As New ReportContent()
            AddContent(content, 0)
            Return DocumentWriter.Write(FormatName(formatType), content.Lines, pPrintOptions.PaperOrientation = PaperOrientation.Landscape)
        End Function

        Private Shared Function FormatName(formatType As ExportFormatType) As String
            Select Case formatType
                Case ExportFormatType.PortableDocFormat : Return "PDF"
                Case ExportFormatType.WordForWindows, ExportFormatType.RichText, ExportFormatType.EditableRTF : Return "RTF"
                Case ExportFormatType.Excel, ExportFormatType.ExcelRecord : Return "XLS"
                Case ExportFormatType.ExcelWorkbook : Return "XLSX"
                Case ExportFormatType.CharacterSeparatedValues : Return "CSV"
                Case Else : Return formatType.ToString()
            End Select
        End Function

        ''' <summary>Title, texts, formula fields, parameters, data rows, then the sub-reports.</summary>
        Private Sub AddContent(content As ReportContent, depth As Integer)
            If depth > 4 Then Return
            If depth > 0 Then content.AddLine("")
            content.AddLine(Name)
            If depth = 0 Then content.Title = Name
            For Each o In pDefinition.AllObjects()
                If TypeOf o Is TextObject AndAlso Not String.IsNullOrWhiteSpace(DirectCast(o, TextObject).Text) Then content.AddLine(DirectCast(o, TextObject).Text)
            Next
            For Each f As FormulaFieldDefinition In pDataDefinition.FormulaFields
                If Not String.IsNullOrWhiteSpace(f.Text) Then content.AddValue(f.Name, ReportContent.FormulaText(f.Text))
            Next
            For Each p In pParameters
                content.AddValue(p.Key, p.Value)
            Next
            For Each t As Table In pDatabase.Tables
                If Campos IsNot Nothing AndAlso TypeOf t.DataSource Is DataTable Then
                    content.AddRows(New DataView(DirectCast(t.DataSource, DataTable)).ToTable(False, Campos))
                Else
                    content.AddRows(t.DataSource)
                End If
            Next
            For Each s As ReportDocument In pSubreports
                s.AddContent(content, depth + 1)
            Next
        End Sub

        ''' <summary>
        ''' Close does nothing in this stub and releases nothing, unlike Crystal Reports, where
        ''' Close closes the loaded report and frees its resources; so Dispose, which only calls it,
        ''' frees nothing either.
        ''' </summary>
        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class ReportClass
        Inherits ReportDocument
    End Class

    ''' <summary>The report's sub-reports. A name or index not yet declared is added, so what is set on it is kept.</summary>
    Public Class Subreports
        Inherits System.Collections.ObjectModel.Collection(Of ReportDocument)

        Protected Overrides Sub InsertItem(index As Integer, item As ReportDocument)
            If item IsNot Nothing Then item.MarkAsSubreport()
            MyBase.InsertItem(index, item)
        End Sub

        Default Public Overloads ReadOnly Property Item(index As Integer) As ReportDocument
            Get
                While Count <= index
                    Add(New ReportDocument() With {.Name = "Subreport" & (Count + 1).ToString()})
                End While
                Return MyBase.Item(index)
            End Get
        End Property

        Default Public Overloads ReadOnly Property Item(name As String) As ReportDocument
            Get
                Dim s = Me.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If s Is Nothing Then
                    s = New ReportDocument() With {.Name = name}
                    Add(s)
                End If
                Return s
            End Get
        End Property
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables()
    End Class

    ''' <summary>The report's tables. An index not yet declared is added.</summary>
    Public Class Tables
        Inherits System.Collections.ObjectModel.Collection(Of Table)

        Default Public Overloads ReadOnly Property Item(index As Integer) As Table
            Get
                While Count <= index
                    Add(New Table() With {.Name = "Table" & (Count + 1).ToString()})
                End While
                Return MyBase.Item(index)
            End Get
        End Property

        Default Public Overloads ReadOnly Property Item(name As String) As Table
            Get
                Dim t = Find(name)
                If t Is Nothing Then
                    t = New Table() With {.Name = name}
                    Add(t)
                End If
                Return t
            End Get
        End Property

        Public Function Find(name As String) As Table
            Return Me.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class Table
        Public Property Name As String = ""
        Public ReadOnly Property DataSource As Object
            Get
                Return pDataSource
            End Get
        End Property
        Private pDataSource As Object

        Public Sub SetDataSource(dataSource As Object)
            pDataSource = dataSource
        End Sub
    End Class

    Public Class PrintOptions
        Public Property PageMargins As PageMargins
        Public Property PaperSize As PaperSize = PaperSize.PaperA4
        Public Property PaperOrientation As PaperOrientation = PaperOrientation.Portrait

        Public Sub ApplyPageMargins(margins As PageMargins)
            PageMargins = margins
        End Sub
    End Class

    Public Class DataDefinition
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions()
    End Class

    ''' <summary>The report's formula fields. A name not yet declared is added, so its text is kept.</summary>
    Public Class FormulaFieldDefinitions
        Inherits System.Collections.ObjectModel.Collection(Of FormulaFieldDefinition)

        Default Public Overloads ReadOnly Property Item(name As String) As FormulaFieldDefinition
            Get
                Dim f = Me.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If f Is Nothing Then
                    f = New FormulaFieldDefinition(name)
                    Add(f)
                End If
                Return f
            End Get
        End Property
    End Class

    Public Class FormulaFieldDefinition
        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Name As String
        Public Property Text As String = ""
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property ReportObjects As New ReportObjects()
        Public ReadOnly Property Sections As New Sections()

        ''' <summary>The report's objects and those of its sections.</summary>
        Friend Function AllObjects() As IEnumerable(Of ReportObject)
            Return ReportObjects.Concat(Sections.SelectMany(Function(s) s.ReportObjects))
        End Function
    End Class

    Public Class Sections
        Inherits System.Collections.ObjectModel.Collection(Of Section)

        Default Public Overloads ReadOnly Property Item(name As String) As Section
            Get
                Return Me.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class Section
        Public Property Name As String = ""
        Public ReadOnly Property ReportObjects As New ReportObjects()
    End Class

    Public Class ReportObjects
        Inherits System.Collections.ObjectModel.Collection(Of ReportObject)

        Default Public Overloads ReadOnly Property Item(name As String) As ReportObject
            Get
                Return Me.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class ObjectFormat
        Public Property CssClass As String = ""
        Public Property EnableCanGrow As Boolean
        Public Property EnableSuppress As Boolean
    End Class

    Public Class ReportObject
        Public Property Name As String = ""
        Public ReadOnly Property ObjectFormat As New ObjectFormat()
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
    End Class

    Public Class TextObject
        Inherits ReportObject

        Public Property Text As String = ""

        Private pFont As System.Drawing.Font

        Public ReadOnly Property Font As System.Drawing.Font
            Get
                If pFont Is Nothing Then pFont = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8)
                Return pFont
            End Get
        End Property

        Public Sub ApplyFont(font As System.Drawing.Font)
            pFont = font
        End Sub
    End Class

    Public Class FieldObject
        Inherits ReportObject

        Private pFont As System.Drawing.Font

        Public ReadOnly Property Font As System.Drawing.Font
            Get
                If pFont Is Nothing Then pFont = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8)
                Return pFont
            End Get
        End Property

        Public Sub ApplyFont(font As System.Drawing.Font)
            pFont = font
        End Sub
    End Class

    Public Class BlobFieldObject
        Inherits FieldObject
    End Class

    Public Class SubreportObject
        Inherits ReportObject

        Public Property SubreportName As String = ""
    End Class

End Namespace
