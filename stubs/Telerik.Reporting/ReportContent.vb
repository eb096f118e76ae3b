' Stand-in support for the report engines (Telerik Reporting and, through it, Crystal Reports):
' gathers what a report holds into lines of cells, title first, then texts, parameters and data rows.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace Telerik.Reporting.Processing

    ''' <summary>
    ''' The content of a report as lines; each line is an array of cells. A line that is Nothing
    ''' starts a new page.
    ''' </summary>
    Public Class ReportContent
        Private Const MaxDepth As Integer = 4

        Public Property Title As String = ""
        Public Property Landscape As Boolean
        Public ReadOnly Property Lines As New List(Of String())

        Public Sub AddLine(ParamArray cells As String())
            Lines.Add(If(cells, New String() {}))
        End Sub

        Public Sub AddPageBreak()
            If Lines.Count > 0 AndAlso Lines(Lines.Count - 1) IsNot Nothing Then Lines.Add(Nothing)
        End Sub

        ''' <summary>Adds "name: value".</summary>
        Public Sub AddValue(name As String, value As Object)
            AddLine(name & ": " & CellText(value))
        End Sub

        ''' <summary>
        ''' Adds the rows of a data source: a DataSet, DataTable, DataView, an ObjectDataSource or
        ''' any IEnumerable (DataRows, objects by their public properties, or plain values). A
        ''' heading line of column names goes before the rows.
        ''' </summary>
        Public Sub AddRows(data As Object)
            AddRows(data, 0)
        End Sub

        Private Sub AddRows(data As Object, depth As Integer)
            If data Is Nothing OrElse depth > MaxDepth Then Return
            Dim indent = New String() {}
            If depth > 0 Then indent = Enumerable.Repeat("", depth).ToArray()

            If TypeOf data Is ObjectDataSource Then
                Dim ods = DirectCast(data, ObjectDataSource)
                Dim inner = ods.DataSource
                If TypeOf inner Is DataSet AndAlso Not String.IsNullOrEmpty(ods.DataMember) AndAlso DirectCast(inner, DataSet).Tables.Contains(ods.DataMember) Then
                    inner = DirectCast(inner, DataSet).Tables(ods.DataMember)
                End If
                AddRows(inner, depth)
                Return
            End If
            If TypeOf data Is DataSet Then
                For Each t As DataTable In DirectCast(data, DataSet).Tables
                    AddRows(t, depth)
                Next
                Return
            End If
            If TypeOf data Is DataView Then
                AddRows(DirectCast(data, DataView).ToTable(), depth)
                Return
            End If
            If TypeOf data Is DataTable Then
                Dim t = DirectCast(data, DataTable)
                Dim cols = t.Columns.Cast(Of DataColumn)().Where(Function(c) IsPrintable(c.DataType)).ToList()
                If cols.Count = 0 Then Return
                Lines.Add(indent.Concat(cols.Select(Function(c) c.ColumnName)).ToArray())
                For Each r As DataRow In t.Rows
                    If r.RowState = DataRowState.Deleted Then Continue For
                    Lines.Add(indent.Concat(cols.Select(Function(c) CellText(r(c)))).ToArray())
                Next
                Return
            End If
            If TypeOf data Is String OrElse TypeOf data Is Byte() OrElse Not TypeOf data Is IEnumerable Then
                If IsPrintable(data.GetType()) Then
                    Lines.Add(indent.Concat({CellText(data)}).ToArray())
                Else
                    AddRows(New Object() {data}, depth)
                End If
                Return
            End If

            Dim items = DirectCast(data, IEnumerable).Cast(Of Object)().Where(Function(x) x IsNot Nothing).ToList()
            If items.Count = 0 Then Return
            If TypeOf items(0) Is DataRow Then
                Dim t = DirectCast(items(0), DataRow).Table
                Dim cols = t.Columns.Cast(Of DataColumn)().Where(Function(c) IsPrintable(c.DataType)).ToList()
                Lines.Add(indent.Concat(cols.Select(Function(c) c.ColumnName)).ToArray())
                For Each r As DataRow In items
                    Lines.Add(indent.Concat(cols.Select(Function(c) CellText(r(c.ColumnName)))).ToArray())
                Next
                Return
            End If
            If IsPrintable(items(0).GetType()) Then
                For Each v In items
                    Lines.Add(indent.Concat({CellText(v)}).ToArray())
                Next
                Return
            End If

            Dim props = TypeDescriptor.GetProperties(items(0)).Cast(Of PropertyDescriptor)().ToList()
            Dim simple = props.Where(Function(p) IsPrintable(p.PropertyType)).ToList()
            Dim nested = props.Where(Function(p) Not IsPrintable(p.PropertyType) AndAlso GetType(IEnumerable).IsAssignableFrom(p.PropertyType) AndAlso p.PropertyType IsNot GetType(Byte())).ToList()
            If simple.Count > 0 Then Lines.Add(indent.Concat(simple.Select(Function(p) p.Name)).ToArray())
            For Each o In items
                Dim itemProps = If(o.GetType() Is items(0).GetType(), simple, TypeDescriptor.GetProperties(o).Cast(Of PropertyDescriptor)().Where(Function(p) IsPrintable(p.PropertyType)).ToList())
                If itemProps.Count > 0 Then Lines.Add(indent.Concat(itemProps.Select(Function(p) CellText(SafeGet(p, o)))).ToArray())
                If o.GetType() Is items(0).GetType() Then
                    For Each p In nested
                        AddRows(SafeGet(p, o), depth + 1)
                    Next
                End If
            Next
        End Sub

        Private Shared Function SafeGet(p As PropertyDescriptor, o As Object) As Object
            Try
                Return p.GetValue(o)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Types written as a cell: numbers, text, dates, booleans, enums.</summary>
        Public Shared Function IsPrintable(t As Type) As Boolean
            If t Is Nothing Then Return False
            Dim u = If(Nullable.GetUnderlyingType(t), t)
            Return u.IsPrimitive OrElse u.IsEnum OrElse u Is GetType(String) OrElse u Is GetType(Decimal) OrElse
                u Is GetType(Date) OrElse u Is GetType(DateTimeOffset) OrElse u Is GetType(TimeSpan) OrElse u Is GetType(Guid) OrElse u Is GetType(Object)
        End Function

        Public Shared Function CellText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            If TypeOf value Is Byte() OrElse TypeOf value Is IO.Stream OrElse TypeOf value Is System.Drawing.Image Then Return ""
            ' A list in a cell (a field typed Object holding the lines) shows its items.
            If TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String Then Return String.Join("; ", DirectCast(value, IEnumerable).Cast(Of Object)().Select(AddressOf CellText))
            Return Convert.ToString(value)
        End Function

        ''' <summary>A Crystal formula that is a string literal ('x' or "x") is its text.</summary>
        Public Shared Function FormulaText(text As String) As String
            If text Is Nothing Then Return ""
            Dim t = text.Trim()
            If t.Length >= 2 AndAlso ((t.StartsWith("'") AndAlso t.EndsWith("'")) OrElse (t.StartsWith("""") AndAlso t.EndsWith(""""))) Then
                Dim q = t(0)
                Dim inner = t.Substring(1, t.Length - 2)
                If Not inner.Replace(q & q, "").Contains(q) Then Return inner.Replace(q & q, q)
            End If
            Return t
        End Function

        ' ---- Telerik documents ----

        Friend Shared Function FromSource(source As ReportSource) As ReportContent
            Dim c As New ReportContent()
            c.AddSource(source, 0)
            Return c
        End Function

        Friend Shared Function FromDocument(doc As IReportDocument, parameters As ParameterCollection) As ReportContent
            Dim c As New ReportContent()
            c.AddDocument(doc, parameters, 0)
            Return c
        End Function

        Private Sub AddSource(source As ReportSource, depth As Integer)
            If source Is Nothing OrElse depth > MaxDepth Then Return
            Dim doc As IReportDocument = Nothing
            If TypeOf source Is InstanceReportSource Then
                doc = DirectCast(source, InstanceReportSource).ReportDocument
            ElseIf TypeOf source Is TypeReportSource Then
                Dim tn = DirectCast(source, TypeReportSource).TypeName
                Dim t = If(Type.GetType(tn), AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(tn.Split(","c)(0).Trim())).FirstOrDefault(Function(x) x IsNot Nothing))
                If t IsNot Nothing Then doc = TryCast(Activator.CreateInstance(t), IReportDocument)
            End If
            AddDocument(doc, source.Parameters, depth)
        End Sub

        Private Sub AddDocument(doc As IReportDocument, parameters As ParameterCollection, depth As Integer)
            If doc Is Nothing Then Return
            Dim values As New List(Of KeyValuePair(Of String, Object))
            For Each p In doc.ReportParameters
                values.Add(New KeyValuePair(Of String, Object)(p.Name, p.Value))
            Next
            If parameters IsNot Nothing Then
                For Each p In parameters
                    values.RemoveAll(Function(x) String.Equals(x.Key, p.Name, StringComparison.OrdinalIgnoreCase))
                    values.Add(New KeyValuePair(Of String, Object)(p.Name, p.Value))
                Next
            End If

            Dim docTitle = If(String.IsNullOrEmpty(doc.DocumentName), doc.Name, doc.DocumentName)
            If String.IsNullOrEmpty(docTitle) Then docTitle = doc.GetType().Name
            If depth = 0 AndAlso String.IsNullOrEmpty(Title) Then Title = docTitle
            ' Only the top report's Landscape reaches the output, and its Margins, PaperKind and
            ' PaperSize are never read, while Telerik lays out each page by all of its page
            ' settings.
            If depth = 0 AndAlso TypeOf doc Is Report Then Landscape = DirectCast(doc, Report).PageSettings.Landscape

            If TypeOf doc Is ReportBook Then
                AddLine(docTitle)
                For Each r In DirectCast(doc, ReportBook).Reports
                    AddPageBreak()
                    AddDocument(r, Nothing, depth + 1)
                Next
                For Each s In DirectCast(doc, ReportBook).ReportSources
                    AddPageBreak()
                    AddSource(s, depth + 1)
                Next
                Return
            End If

            If depth > 0 Then AddLine("")
            AddLine(docTitle)
            Dim report = TryCast(doc, Report)
            If report Is Nothing Then Return

            Dim subs As New List(Of SubReport)
            Dim tables As New List(Of Table)
            ' Items become lines in collection order, and Location, Size and section Height are
            ' never read, whereas Telerik places each item at its Location and Size inside its
            ' section.
            AddItems(report.Items, values, subs, tables)
            ' Every parameter is printed as a "name: value" line here, where Telerik shows a
            ' parameter only through an item that refers to it.
            For Each kv In values
                AddValue(kv.Key, kv.Value)
            Next
            ' The rows come after all item texts as one listing of every printable column, whereas
            ' Telerik repeats the detail section once per data row and shows only what its items
            ' bind.
            AddRows(report.DataSource)
            For Each t In tables
                AddRows(t.DataSource)
            Next
            ' Sub-reports are written last, after the data rows, rather than at the place their
            ' item holds in the layout as in Telerik.
            For Each s In subs
                AddSource(s.ReportSource, depth + 1)
            Next
        End Sub

        Private Sub AddItems(items As ItemCollection, values As List(Of KeyValuePair(Of String, Object)), subs As List(Of SubReport), tables As List(Of Table))
            For Each i In items
                If i Is Nothing OrElse Not i.Visible Then Continue For
                If TypeOf i Is SubReport Then
                    subs.Add(DirectCast(i, SubReport))
                    Continue For
                End If
                If TypeOf i Is Table Then tables.Add(DirectCast(i, Table))
                Dim text As String = Nothing
                If TypeOf i Is TextBox Then text = DirectCast(i, TextBox).Value
                ' Tags are stripped down to plain text here, while Telerik's HtmlTextBox renders
                ' the HTML formatting it supports.
                If TypeOf i Is HtmlTextBox Then text = Regex.Replace(If(DirectCast(i, HtmlTextBox).Value, ""), "<[^>]*>", "")
                text = ItemText(text, values)
                If Not String.IsNullOrWhiteSpace(text) Then AddLine(text)
                AddItems(i.Items, values, subs, tables)
            Next
        End Sub

        ''' <summary>
        ''' A plain value is itself; "= Parameters.X.Value" is the parameter's value; other
        ''' expressions (fields of the rows, which are written with the rows) are left out.
        ''' </summary>
        Private Shared Function ItemText(text As String, values As List(Of KeyValuePair(Of String, Object))) As String
            If text Is Nothing Then Return Nothing
            If Not text.TrimStart().StartsWith("=") Then Return text
            Dim m = Regex.Match(text, "^\s*=\s*Parameters\.(\w+)\.Value\s*$", RegexOptions.IgnoreCase)
            If m.Success Then
                Dim name = m.Groups(1).Value
                Dim kv = values.FirstOrDefault(Function(x) String.Equals(x.Key, name, StringComparison.OrdinalIgnoreCase))
                Return CellText(kv.Value)
            End If
            ' Telerik evaluates every expression, such as field references, for each row; here any
            ' other expression gives Nothing, so its item adds no line.
            Return Nothing
        End Function
    End Class

End Namespace
