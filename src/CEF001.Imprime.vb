Imports InovarAlunos.Relatorios.Crystal
Imports InovarMais.Core.Extensions
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico

Partial Public Class CEF001

    ''' <summary>
    ''' The term of one CEF enrolment, one page: the pupil's identification and filiation, his
    ''' place of birth, the course, class and school year, the subjects with their grades and the
    ''' final classification. The page takes the format chosen in the dialog (PDF by default).
    ''' </summary>
    Private Sub Imprime(pkMatricula As Integer, nomeAluno As String, freguesia As String, concelho As String, nascimento As Date, pai As String, mae As String, numeroProcesso As Integer)
        Dim app = ApplicationHelper.GetFromApplication()

        Using rpt As New CEF001_Termo
            rpt.SetFormula("Aluno", nomeAluno)
            rpt.SetFormula("NumeroProcesso", numeroProcesso)
            rpt.SetFormula("DataNascimento", nascimento.To_ddmmyyyy_ZeroPadded)
            rpt.SetFormula("Freguesia", freguesia)
            rpt.SetFormula("Concelho", concelho)
            rpt.SetFormula("Pai", pai)
            rpt.SetFormula("Mae", mae)
            rpt.SetFormula("Escola", app.Escola.NomeImpressao)
            rpt.SetFormula("CargoDireccao", _orgaoGestao)
            rpt.SetFormula("Localidade", app.Escola.LocalidadeImpressao)

            For Each kvp As KeyValuePair(Of String, String) In (New ImpressaoCEFService).ImprimeMapaCEF001(pkMatricula)
                rpt.SetFormula(kvp.Key, kvp.Value)
            Next

            AddPage(rpt, pData.Formato)
            rpt.Close()
        End Using
    End Sub

End Class
