' Layout family Relatorios.Alunos.S003_Anual: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.S003_Anual

    ''' <summary>
    ''' Only NomeCurso is Object; every other header member is String, and ListaDados stays Nothing
    ''' until the caller creates it.
    ''' </summary>
    Public Class Formula

        Public Property Alienas As String
        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property DTNome As String
        Public Property Escola As String
        Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.S003_Anual.Formula.Dados)
        Public Property NomeCurso As Object
        Public Property OrgaoGestao As String
        Public Property Secretario As String
        Public Property Turma As String

        ''' <summary>
        ''' One pupil row: each subject position n from 1 to 16 has three members, Discn, Discn_CF
        ''' and Discn_CIF, so a row holds at most sixteen subjects; for n = 4 these are Disc4,
        ''' Disc4_CF and Disc4_CIF.
        ''' </summary>
        Public Class Dados

            Public Property Averbamentos As Object
            ''' <summary>
            ''' All members are Object, so each can hold a grade as a number or as text, and unused
            ''' positions stay Nothing.
            ''' </summary>
            Public Property Disc1 As Object
            Public Property Disc1_CF As Object
            Public Property Disc1_CIF As Object
            Public Property Disc2 As Object
            Public Property Disc2_CF As Object
            Public Property Disc2_CIF As Object
            Public Property Disc3 As Object
            Public Property Disc3_CF As Object
            Public Property Disc3_CIF As Object
            Public Property Disc4 As Object
            Public Property Disc4_CF As Object
            Public Property Disc4_CIF As Object
            Public Property Disc5 As Object
            Public Property Disc5_CF As Object
            Public Property Disc5_CIF As Object
            Public Property Disc6 As Object
            Public Property Disc6_CF As Object
            Public Property Disc6_CIF As Object
            Public Property Disc7 As Object
            Public Property Disc7_CF As Object
            Public Property Disc7_CIF As Object
            Public Property Disc8 As Object
            Public Property Disc8_CF As Object
            Public Property Disc8_CIF As Object
            Public Property Disc9 As Object
            Public Property Disc9_CF As Object
            Public Property Disc9_CIF As Object
            Public Property Disc10 As Object
            Public Property Disc10_CF As Object
            Public Property Disc10_CIF As Object
            Public Property Disc11 As Object
            Public Property Disc11_CF As Object
            Public Property Disc11_CIF As Object
            Public Property Disc12 As Object
            Public Property Disc12_CF As Object
            Public Property Disc12_CIF As Object
            Public Property Disc13 As Object
            Public Property Disc13_CF As Object
            Public Property Disc13_CIF As Object
            Public Property Disc14 As Object
            Public Property Disc14_CF As Object
            Public Property Disc14_CIF As Object
            Public Property Disc15 As Object
            Public Property Disc15_CF As Object
            Public Property Disc15_CIF As Object
            Public Property Disc16 As Object
            Public Property Disc16_CF As Object
            Public Property Disc16_CIF As Object
            ''' <summary>
            ''' NMatricula, Nome and NProcesso are Object as well, and nothing here requires them to
            ''' be set.
            ''' </summary>
            Public Property NMatricula As Object
            Public Property Nome As Object
            Public Property NProcesso As Object
        End Class
    End Class

    ''' <summary>
    ''' With no explicit values, the members are numbered from 0: Anual is 0, Semestre 1 and
    ''' Trimestre 2.
    ''' </summary>
    Public Enum Organizacao
        Anual
        Semestre
        Trimestre
    End Enum

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S003_Anual"
            DocumentName = "S003_Anual"
        End Sub

        ''' <summary>
        ''' Chains to Me.New() for the name, then passes the three arguments under keys matching
        ''' their parameter names, including the leading underscore of "_organizacao".
        ''' </summary>
        Public Sub New(_organizacao As Global.Relatorios.Alunos.S003_Anual.Organizacao, valor2 As String, mostraLogoFSE As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "_organizacao", _organizacao)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        ''' <summary>
        ''' Passes the Formula, rows included, under the key "formula", the same key that S003 uses.
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.S003_Anual.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
