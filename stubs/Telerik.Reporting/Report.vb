' Stand-in for the Telerik Reporting report, report book, parameters, report sources and data
' sources. A report keeps what the code gives it; ReportProcessor writes that content out.
Imports Telerik.Reporting.Drawing

Namespace Telerik.Reporting

    Public Interface IReportDocument
        Property Name As String
        Property DocumentName As String
        ReadOnly Property ReportParameters As ReportParameterCollection
    End Interface

    Public Enum ReportParameterType
        [String]
        [Integer]
        Float
        [DateTime]
        [Boolean]
    End Enum

    Public Class ReportParameter
        Public Sub New()
        End Sub

        Public Sub New(name As String, type As ReportParameterType, value As Object)
            Me.Name = name
            Me.Type = type
            Me.Value = value
        End Sub

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Type As ReportParameterType = ReportParameterType.String
        Public Property Value As Object
        Public Property Visible As Boolean
        Public Property AllowNull As Boolean
        Public Property AllowBlank As Boolean = True
        Public Property MultiValue As Boolean
    End Class

    Public Class ReportParameterCollection
        Inherits System.Collections.ObjectModel.Collection(Of ReportParameter)

        Public Overloads Function Add(name As String, type As ReportParameterType, value As Object) As ReportParameter
            Dim p As New ReportParameter(name, type, value)
            Add(p)
            Return p
        End Function

        ''' <summary>The parameter of that name; a name not yet declared is added, so a value set on it is kept.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As ReportParameter
            Get
                Dim p = Me.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If p Is Nothing Then
                    p = New ReportParameter(name, ReportParameterType.String, Nothing)
                    Add(p)
                End If
                Return p
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            Return Me.Any(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class PageSettings
        Public Property Landscape As Boolean
        Public Property Margins As New MarginsU()
        Public Property PaperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.A4
        Public Property PaperSize As SizeU
    End Class

    Public Class Report
        Inherits ReportItemBase
        Implements IReportDocument, IDisposable

        Private ReadOnly pParameters As New ReportParameterCollection()

        Public Property DataSource As Object
        Public Property DocumentName As String = "" Implements IReportDocument.DocumentName
        Public Property PageSettings As New PageSettings()
        Public Property BookmarkId As String = ""
        Public Property DocumentMapText As String = ""
        Public Property PageNumberingStyle As PageNumberingStyle = PageNumberingStyle.ResetNumberingAndCount
        Public Property Width As Unit

        Public Overloads Property Name As String Implements IReportDocument.Name
            Get
                Return MyBase.Name
            End Get
            Set(value As String)
                MyBase.Name = value
            End Set
        End Property

        Public ReadOnly Property ReportParameters As ReportParameterCollection Implements IReportDocument.ReportParameters
            Get
                Return pParameters
            End Get
        End Property

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Enum PageNumberingStyle
        ResetNumberingAndCount
        [Continue]
        ContinueNumberingOnly
        ResetNumberingOnly
    End Enum

    Public Class ReportBook
        Implements IReportDocument

        Private ReadOnly pParameters As New ReportParameterCollection()
        Private ReadOnly pReports As New ReportCollection()
        Private ReadOnly pSources As New ReportSourceCollection()

        Public Property Name As String = "" Implements IReportDocument.Name
        Public Property DocumentName As String = "" Implements IReportDocument.DocumentName

        Public ReadOnly Property ReportParameters As ReportParameterCollection Implements IReportDocument.ReportParameters
            Get
                Return pParameters
            End Get
        End Property

        ''' <summary>The book's reports, in order; they print before the report sources.</summary>
        Public ReadOnly Property Reports As ReportCollection
            Get
                Return pReports
            End Get
        End Property

        Public ReadOnly Property ReportSources As ReportSourceCollection
            Get
                Return pSources
            End Get
        End Property
    End Class

    Public Class ReportCollection
        Inherits System.Collections.ObjectModel.Collection(Of Report)

        Public Sub AddRange(reports As IEnumerable(Of Report))
            For Each r In reports
                Add(r)
            Next
        End Sub
    End Class

    Public Class Parameter
        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub

        Public Property Name As String = ""
        Public Property Value As Object
    End Class

    Public Class ParameterCollection
        Inherits System.Collections.ObjectModel.Collection(Of Parameter)

        Public Overloads Sub Add(name As String, value As Object)
            Add(New Parameter(name, value))
        End Sub
    End Class

    Public MustInherit Class ReportSource
        Private ReadOnly pParameters As New ParameterCollection()

        Public ReadOnly Property Parameters As ParameterCollection
            Get
                Return pParameters
            End Get
        End Property
    End Class

    Public Class InstanceReportSource
        Inherits ReportSource

        Public Property ReportDocument As IReportDocument
    End Class

    Public Class TypeReportSource
        Inherits ReportSource

        Public Property TypeName As String = ""
    End Class

    Public Class ReportSourceCollection
        Inherits System.Collections.ObjectModel.Collection(Of ReportSource)
    End Class

    Public Class ObjectDataSource
        Public Sub New()
        End Sub

        Public Sub New(dataSource As Object, dataMember As String)
            Me.DataSource = dataSource
            Me.DataMember = dataMember
        End Sub

        Public Property Name As String = ""
        Public Property DataSource As Object
        Public Property DataMember As String = ""
    End Class

End Namespace
