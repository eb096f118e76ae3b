' Layout family Relatorios.Alunos.S003: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.S003

    Public Class Formula

        ''' <summary>
        ''' Every Boolean member (ComFaltas, ComSombreado, EscondeData, EsconderDT,
        ''' EsconderOrgaoGestao, EsconderSecretario, MostraEstatistica, MostraLinhas) stays False
        ''' until the caller sets it.
        ''' </summary>
        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property AssinaturaDT As String
        Public Property AssinaturaOrgaoGestao As String
        Public Property AssinaturaSecretario As String
        Public Property ComFaltas As Boolean
        Public Property ComSombreado As Boolean
        Public Property DTNome As String
        ''' <summary>
        ''' Escola is Object, unlike the other text members, so any value can be assigned to it.
        ''' </summary>
        Public Property Escola As Object
        Public Property EscondeData As Boolean
        Public Property EsconderDT As Boolean
        Public Property EsconderOrgaoGestao As Boolean
        Public Property EsconderSecretario As Boolean
        Public Property IDRelatorio As String
        Public Property Legenda As String
        ''' <summary>
        ''' ListaDados and Niveis both start as Nothing and must be created by the caller; Niveis
        ''' reuses the Nivel type nested in EB031.Formula instead of declaring its own.
        ''' </summary>
        Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.S003.Formula.Dados)
        Public Property MostraEstatistica As Boolean
        Public Property MostraLinhas As Boolean
        Public Property Niveis As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB031.Formula.Nivel)
        Public Property NomeCurso As String
        Public Property OrgaoGestao As String
        ''' <summary>
        ''' Periodo is String here, whereas the EB121 Formula keeps it as Object.
        ''' </summary>
        Public Property Periodo As String
        Public Property Secretario As String
        Public Property Turma As String

        ''' <summary>
        ''' One pupil row. The numbered members fall into eight groups (AL, AV, CF, CI, Disc, FI, FJ
        ''' and TipoFormacao), each numbered 1 to 16, so a row has sixteen slots per group; a
        ''' seventeenth would need a new member in all eight groups.
        ''' </summary>
        Public Class Dados

            ''' <summary>
            ''' All numbered members are Object, so a slot can hold a number, text or Nothing, and
            ''' an unused slot stays Nothing unless the caller sets it.
            ''' </summary>
            Public Property AL1 As Object
            Public Property AL2 As Object
            Public Property AL3 As Object
            Public Property AL4 As Object
            Public Property AL5 As Object
            Public Property AL6 As Object
            Public Property AL7 As Object
            Public Property AL8 As Object
            Public Property AL9 As Object
            Public Property AL10 As Object
            Public Property AL11 As Object
            Public Property AL12 As Object
            Public Property AL13 As Object
            Public Property AL14 As Object
            Public Property AL15 As Object
            Public Property AL16 As Object
            Public Property AV1 As Object
            Public Property AV2 As Object
            Public Property AV3 As Object
            Public Property AV4 As Object
            Public Property AV5 As Object
            Public Property AV6 As Object
            Public Property AV7 As Object
            Public Property AV8 As Object
            Public Property AV9 As Object
            Public Property AV10 As Object
            Public Property AV11 As Object
            Public Property AV12 As Object
            Public Property AV13 As Object
            Public Property AV14 As Object
            Public Property AV15 As Object
            Public Property AV16 As Object
            Public Property Averbamentos As Object
            Public Property CF1 As Object
            Public Property CF2 As Object
            Public Property CF3 As Object
            Public Property CF4 As Object
            Public Property CF5 As Object
            Public Property CF6 As Object
            Public Property CF7 As Object
            Public Property CF8 As Object
            Public Property CF9 As Object
            Public Property CF10 As Object
            Public Property CF11 As Object
            Public Property CF12 As Object
            Public Property CF13 As Object
            Public Property CF14 As Object
            Public Property CF15 As Object
            Public Property CF16 As Object
            Public Property CI1 As Object
            Public Property CI2 As Object
            Public Property CI3 As Object
            Public Property CI4 As Object
            Public Property CI5 As Object
            Public Property CI6 As Object
            Public Property CI7 As Object
            Public Property CI8 As Object
            Public Property CI9 As Object
            Public Property CI10 As Object
            Public Property CI11 As Object
            Public Property CI12 As Object
            Public Property CI13 As Object
            Public Property CI14 As Object
            Public Property CI15 As Object
            Public Property CI16 As Object
            ''' <summary>
            ''' The suffix is the only link between groups: nothing in the type ties Disc3 to CF3 or
            ''' FI3, so keeping them aligned is up to whoever fills the row.
            ''' </summary>
            Public Property Disc1 As Object
            Public Property Disc2 As Object
            Public Property Disc3 As Object
            Public Property Disc4 As Object
            Public Property Disc5 As Object
            Public Property Disc6 As Object
            Public Property Disc7 As Object
            Public Property Disc8 As Object
            Public Property Disc9 As Object
            Public Property Disc10 As Object
            Public Property Disc11 As Object
            Public Property Disc12 As Object
            Public Property Disc13 As Object
            Public Property Disc14 As Object
            Public Property Disc15 As Object
            Public Property Disc16 As Object
            Public Property FI1 As Object
            Public Property FI2 As Object
            Public Property FI3 As Object
            Public Property FI4 As Object
            Public Property FI5 As Object
            Public Property FI6 As Object
            Public Property FI7 As Object
            Public Property FI8 As Object
            Public Property FI9 As Object
            Public Property FI10 As Object
            Public Property FI11 As Object
            Public Property FI12 As Object
            Public Property FI13 As Object
            Public Property FI14 As Object
            Public Property FI15 As Object
            Public Property FI16 As Object
            Public Property FJ1 As Object
            Public Property FJ2 As Object
            Public Property FJ3 As Object
            Public Property FJ4 As Object
            Public Property FJ5 As Object
            Public Property FJ6 As Object
            Public Property FJ7 As Object
            Public Property FJ8 As Object
            Public Property FJ9 As Object
            Public Property FJ10 As Object
            Public Property FJ11 As Object
            Public Property FJ12 As Object
            Public Property FJ13 As Object
            Public Property FJ14 As Object
            Public Property FJ15 As Object
            Public Property FJ16 As Object
            ''' <summary>
            ''' NMatricula, Nome and NProcesso are Object, so they accept numbers as well as text.
            ''' </summary>
            Public Property NMatricula As Object
            Public Property Nome As Object
            Public Property NProcesso As Object
            ''' <summary>
            ''' Pat is the only Integer in the row and reads 0 when unset; TxtProva is the only
            ''' String.
            ''' </summary>
            Public Property Pat As Integer
            Public Property TipoFormacao1 As Object
            Public Property TipoFormacao2 As Object
            Public Property TipoFormacao3 As Object
            Public Property TipoFormacao4 As Object
            Public Property TipoFormacao5 As Object
            Public Property TipoFormacao6 As Object
            Public Property TipoFormacao7 As Object
            Public Property TipoFormacao8 As Object
            Public Property TipoFormacao9 As Object
            Public Property TipoFormacao10 As Object
            Public Property TipoFormacao11 As Object
            Public Property TipoFormacao12 As Object
            Public Property TipoFormacao13 As Object
            Public Property TipoFormacao14 As Object
            Public Property TipoFormacao15 As Object
            Public Property TipoFormacao16 As Object
            Public Property TxtProva As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' The parameterless constructor only names the report; the overload below builds on it.
        ''' </summary>
        Public Sub New()
            Name = "S003"
            DocumentName = "S003"
        End Sub

        ''' <summary>
        ''' Runs Me.New() first so the name is set, then passes the variant under "tipo" and the
        ''' flag under "mostraLogoFSE".
        ''' </summary>
        Public Sub New(tipo As Global.Relatorios.Alunos.S003.TipoRelatorio, mostraLogoFSE As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "tipo", tipo)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        ''' <summary>
        ''' Passes the whole Formula, with its ListaDados and Niveis lists, under the key "formula".
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.S003.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

    ''' <summary>
    ''' The six variants have no explicit values, so they are numbered from 0 in declaration order:
    ''' naoFinalAlineas is 0 and paraFinalSemAlineas is 5. Inserting or reordering members shifts
    ''' the numbers of every member after the change.
    ''' </summary>
    Public Enum TipoRelatorio
        naoFinalAlineas
        naoefinal
        paraFinalCienciasComAlineas
        paraFinalCienciasSemAlineas
        paraFinalComAlineas
        paraFinalSemAlineas
    End Enum

End Namespace
