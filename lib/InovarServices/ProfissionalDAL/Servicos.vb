Imports System.Text.RegularExpressions

Namespace InovarProfissionalDAL.DAL

    ''' <summary>Schools, as seen by the professional courses.</summary>
    Partial Public Class EscolaService

        ''' <summary>The reports of a print bar that the school chose not to print (table relatorionaoimprimir).</summary>
        Public Function DaListaRelatoriosNaoImprimir(idEscola As Integer, nomeBarra As String) As List(Of String)
            Return Q("SELECT nomerelatorio FROM relatorionaoimprimir WHERE fk_escola = @e AND nomebarra = @b", "e", idEscola, "b", If(nomeBarra, "")) _
                .Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        End Function

        ''' <summary>The ministry (MISI) code of a public school.</summary>
        Public Function DaCodigoEscolaMISI(fkEscolaMISI As Integer) As String
            Return Str("SELECT codigo FROM escolasmisi WHERE pk_escolasmisi = @p", "p", fkEscolaMISI)
        End Function

        ''' <summary>The ministry (MISI) code of a private school.</summary>
        Public Function DaCodigoEscolaPrivadaMISI(fkEscolaMISI As Integer) As String
            Return Str("SELECT codigo FROM escolasprivadomisi WHERE pk_escolasprivadomisi = @p", "p", fkEscolaMISI)
        End Function

    End Class

    Partial Public Class UtilService

        ''' <summary>Which version of the rules of Portaria 235 the school follows.</summary>
        Public Enum TipoConfigMXPortaria235
            PortariaAntiga = 1
            PortariaNova = 2
            PortariaFinda2018_2019 = 3
            IncluiMXPortaria235 = 4
        End Enum

        ''' <summary>First and last word of a name: "Ana Maria Silva" gives "Ana Silva".</summary>
        Public Function DaNomeReduzido(nome As String) As String
            If String.IsNullOrWhiteSpace(nome) Then Return ""
            Dim partes = nome.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If partes.Length = 1 Then Return partes(0)
            Return partes(0) & " " & partes(partes.Length - 1)
        End Function

        ''' <summary>The text without its digits (and the blanks they leave).</summary>
        Public Function RetiraNumerosDoTexto(texto As String) As String
            If texto Is Nothing Then Return ""
            Return Regex.Replace(Regex.Replace(texto, "\d", ""), "\s{2,}", " ").Trim()
        End Function

        ''' <summary>
        ''' For each school year of the professional courses, the length of a lesson in hours
        ''' (table anolectivo, minutostempolectivo; 50 minutes from 2012 on, 45 before, when unset).
        ''' </summary>
        Public Function ConstroiValorFormulaParaMinutosTempoLectivo(idEscola As Integer, codigoMISI As String) As Dictionary(Of Integer, Double)
            Dim dc As New Dictionary(Of Integer, Double)
            For Each r As DataRow In Q("SELECT ano, minutostempolectivo FROM anolectivo WHERE ano IS NOT NULL").Rows
                Dim ano = CInt(r("ano"))
                Dim minutos As Double = If(IsDBNull(r("minutostempolectivo")), If(ano >= 2012, 50, 45), CDbl(r("minutostempolectivo")))
                dc(ano) = minutos / 60
            Next
            Return dc
        End Function

        ''' <summary>The description of a curricular year (table anocurricular); with anoCurricular123 as "1.º/2.º/3.º Ano".</summary>
        Public Shared Function GetDescricaoAnoCurricular(idAno As Integer, anoCurricular123 As Boolean) As String
            Dim dt = Q("SELECT descricao, ordem FROM anocurricular WHERE pk_anocurricular = @a", "a", idAno)
            If dt.Rows.Count = 0 Then Return ""
            If anoCurricular123 AndAlso Not IsDBNull(dt.Rows(0)("ordem")) Then Return CInt(dt.Rows(0)("ordem")) & ".º Ano"
            Return If(IsDBNull(dt.Rows(0)("descricao")), "", CStr(dt.Rows(0)("descricao")))
        End Function

    End Class

    ''' <summary>Classes of the professional courses (table turma of the professional database).</summary>
    Partial Public Class TurmaWebService

        Public Function GetPKTurmas(anoLectivo As Integer) As List(Of Integer)
            Return Ints("SELECT pk_turma FROM turma WHERE anolectivo = @a ORDER BY pk_turma", "a", anoLectivo)
        End Function

        Public Function GetTurmasDirectorTurmaNoAnoLectivo(anoLectivo As Integer, idProfessor As Integer) As List(Of Integer)
            Return Ints("SELECT pk_turma FROM turma WHERE anolectivo = @a AND fk_directorturma = @p", "a", anoLectivo, "p", idProfessor)
        End Function

        Public Function DaListaTurmasDirectorCursoNoAnoLectivo(anoLectivo As Integer, idProfessor As Integer) As List(Of Integer)
            Return Ints("SELECT pk_turma FROM turma WHERE anolectivo = @a AND fk_directorcurso = @p", "a", anoLectivo, "p", idProfessor)
        End Function

    End Class

    ''' <summary>School years of the professional courses.</summary>
    Partial Public Class AnoLectivoService

        Public Function DaPKAnoLectivoActivo(idEscola As Integer) As Integer
            Return Int("SELECT pk_anolectivo FROM anolectivo WHERE activo ORDER BY ano DESC LIMIT 1")
        End Function

    End Class

End Namespace
