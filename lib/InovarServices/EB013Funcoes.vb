Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The functions of the class grade sheets (EB013) that other sheets reuse.</summary>
    Public NotInheritable Class EB013_funcoes
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Fills the levels table of a sheet (columns Niveis, Disc1..DiscN, Negativas, Mencao): one
        ''' row per qualitative grade given, with the number of students of each subject with that
        ''' grade (the final grade CF when mostraCF and filled, else the term's grade); with
        ''' mencoesAgregadas the grades are compared by their first letter. Negativas is "1" for a
        ''' negative grade.
        ''' </summary>
        Public Shared Sub DaDTNiveis(dtNiveis As DataTable, dt As DataTable, numDisciplinas As Integer, mostraCF As Boolean, mencoesAgregadas As Boolean, niveis As List(Of DTOTipoAvaliacao))
            Dim chave = Function(v As String) If(mencoesAgregadas AndAlso v.Length > 0, v.Substring(0, 1), v).ToUpperInvariant()
            For Each n In If(niveis, New List(Of DTOTipoAvaliacao))
                Dim linha = dtNiveis.NewRow()
                linha("Niveis") = If(String.IsNullOrEmpty(n.Descricao), n.Valor, n.Descricao)
                For ix = 1 To numDisciplinas
                    Dim col = If(mostraCF AndAlso dt.Columns.Contains("CF" & ix) AndAlso dt.Rows.Cast(Of DataRow)().Any(Function(x) Not IsDBNull(x("CF" & ix)) AndAlso CStr(x("CF" & ix)) <> ""), "CF" & ix, "Disc" & ix)
                    Dim c = 0
                    If dt.Columns.Contains(col) Then
                        c = dt.Rows.Cast(Of DataRow)().Count(Function(x) Not IsDBNull(x(col)) AndAlso CStr(x(col)).Trim() <> "" AndAlso chave(CStr(x(col)).Trim()) = chave(n.Valor.Trim()))
                    End If
                    If dtNiveis.Columns.Contains("Disc" & ix) Then linha("Disc" & ix) = CStr(c)
                Next
                If dtNiveis.Columns.Contains("Negativas") Then linha("Negativas") = If(PautaTurma.Positiva(n.Valor).GetValueOrDefault(True), "0", "1")
                If dtNiveis.Columns.Contains("Mencao") Then linha("Mencao") = n.Valor
                dtNiveis.Rows.Add(linha)
            Next
        End Sub

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOTipoAvaliacao
        ''' <summary>Whether the grade counts as positive.</summary>
        Public Property NotaPositiva As Boolean
    End Class

End Namespace
