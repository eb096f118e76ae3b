' How a layout keeps what its caller gives it: rows become the report's data, plain values its
' parameters, a header object (Construtor, Configuracao...) the text boxes of its fields, and a
' report a sub-report.
Imports System.ComponentModel

Namespace Relatorios

    Friend Module Conteudo

        ''' <summary>Keeps one value that the caller gave the report, under the given name.</summary>
        Public Sub Recebe(report As Telerik.Reporting.Report, nome As String, valor As Object)
            If valor Is Nothing Then Return
            If TypeOf valor Is Telerik.Reporting.Report Then
                Dim s As New Telerik.Reporting.SubReport() With {.Name = nome}
                s.ReportSource = New Telerik.Reporting.InstanceReportSource() With {.ReportDocument = DirectCast(valor, Telerik.Reporting.Report)}
                report.Items.Add(s)
            ElseIf TypeOf valor Is Telerik.Reporting.ReportSource Then
                report.Items.Add(New Telerik.Reporting.SubReport() With {.Name = nome, .ReportSource = DirectCast(valor, Telerik.Reporting.ReportSource)})
            ElseIf EValor(valor.GetType()) Then
                report.ReportParameters(nome).Value = valor
            ElseIf TypeOf valor Is DataSet OrElse TypeOf valor Is DataTable OrElse TypeOf valor Is DataView OrElse TypeOf valor Is IEnumerable Then
                AcrescentaDados(report, nome, valor)
            Else
                MostraCampos(report, nome, valor)
            End If
        End Sub

        ''' <summary>Keeps one value given to a Crystal layout: rows as its data, anything else as a parameter.</summary>
        Public Sub Recebe(report As CrystalDecisions.CrystalReports.Engine.ReportDocument, nome As String, valor As Object)
            If valor Is Nothing Then Return
            If TypeOf valor Is DataSet OrElse TypeOf valor Is DataTable OrElse (TypeOf valor Is IEnumerable AndAlso Not TypeOf valor Is String) Then
                report.SetDataSource(valor)
            Else
                report.SetParameterValue(nome, valor)
            End If
        End Sub

        ''' <summary>Rows: the first become the report's data; more rows given one by one are appended; other tables go in a table item.</summary>
        Public Sub AcrescentaDados(report As Telerik.Reporting.Report, nome As String, dados As Object)
            If dados Is Nothing Then Return
            Dim tabela = TypeOf dados Is DataSet OrElse TypeOf dados Is DataTable OrElse TypeOf dados Is DataView
            If report.DataSource Is Nothing Then
                If tabela Then
                    report.DataSource = dados
                Else
                    report.DataSource = New List(Of Object)(Linhas(dados))
                End If
            ElseIf Not tabela AndAlso TypeOf report.DataSource Is List(Of Object) Then
                DirectCast(report.DataSource, List(Of Object)).AddRange(Linhas(dados))
            Else
                report.Items.Add(New Telerik.Reporting.Table() With {.Name = nome, .DataSource = dados})
            End If
        End Sub

        Private Function Linhas(dados As Object) As IEnumerable(Of Object)
            If TypeOf dados Is IEnumerable AndAlso Not TypeOf dados Is String Then Return DirectCast(dados, IEnumerable).Cast(Of Object)()
            Return {dados}
        End Function

        ''' <summary>The fields of a header object, one text box each ("Field: value").</summary>
        Public Sub MostraCampos(report As Telerik.Reporting.Report, nome As String, objecto As Object)
            For Each p As PropertyDescriptor In TypeDescriptor.GetProperties(objecto)
                Dim v = p.GetValue(objecto)
                If v Is Nothing Then Continue For
                If EValor(p.PropertyType) OrElse EValor(v.GetType()) Then
                    report.Items.Add(New Telerik.Reporting.TextBox() With {.Name = nome & "." & p.Name, .Value = p.Name & ": " & Convert.ToString(v)})
                ElseIf TypeOf v Is IEnumerable AndAlso Not TypeOf v Is Byte() Then
                    report.Items.Add(New Telerik.Reporting.Table() With {.Name = nome & "." & p.Name, .DataSource = v})
                End If
            Next
        End Sub

        Private Function EValor(t As Type) As Boolean
            Dim u = If(Nullable.GetUnderlyingType(t), t)
            Return u.IsPrimitive OrElse u.IsEnum OrElse u Is GetType(String) OrElse u Is GetType(Decimal) OrElse u Is GetType(Date)
        End Function

    End Module

End Namespace
