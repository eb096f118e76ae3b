' Layout Relatorios.Alunos.AN11_2021: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Name and DocumentName are both "AN11_2021" for either constructor.
    ''' </summary>
    Public Class AN11_2021
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN11_2021"
            DocumentName = "AN11_2021"
        End Sub

        ''' <summary>
        ''' There are 22 parameters: the first 21 match AN11's types position by position, but
        ''' legenda replaces valor7 and strObs replaces observacoes, so those keys differ from
        ''' AN11's; colMedia is added last, so a call moved over from AN11 needs one more argument.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String, texto As String, valor3 As Object, valor4 As Object, valor5 As String, valor6 As Object, legenda As String, tituloSecretario As String, secretario As String, dT As String, tituloDocente As String, nomeOrgaoGestao As String, orgaoGestao As String, escondeData As Boolean, escondeDiretor As Boolean, escondeDT As Boolean, escondeSecretario As Boolean, valor18 As String, valor19 As String, strObs As Object, valor21 As String, colMedia As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "valor4", valor4)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
            Global.Relatorios.Conteudo.Recebe(Me, "valor6", valor6)
            Global.Relatorios.Conteudo.Recebe(Me, "legenda", legenda)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloSecretario", tituloSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "secretario", secretario)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "tituloDocente", tituloDocente)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeOrgaoGestao", nomeOrgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "orgaoGestao", orgaoGestao)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeData", escondeData)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDiretor", escondeDiretor)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeDT", escondeDT)
            Global.Relatorios.Conteudo.Recebe(Me, "escondeSecretario", escondeSecretario)
            Global.Relatorios.Conteudo.Recebe(Me, "valor18", valor18)
            Global.Relatorios.Conteudo.Recebe(Me, "valor19", valor19)
            Global.Relatorios.Conteudo.Recebe(Me, "strObs", strObs)
            Global.Relatorios.Conteudo.Recebe(Me, "valor21", valor21)
            ' colMedia goes last, as the 22nd value handed to Recebe.
            Global.Relatorios.Conteudo.Recebe(Me, "colMedia", colMedia)
        End Sub

        ''' <summary>
        ''' The list is typed List(Of AN11_2021.Formula.Nota), a different type from AN11's Nota
        ''' even where property names match, so AN11 rows are rejected at compile time; it goes to
        ''' AcrescentaDados under the key "notas".
        ''' </summary>
        Public Sub AddRows(notas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN11_2021.Formula.Nota))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "notas", notas)
        End Sub

        ''' <summary>
        ''' The header is a Nota, typed like the rows, and goes to Recebe under the key "notaEmpty".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(notaEmpty As Global.Relatorios.Alunos.AN11_2021.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "notaEmpty", notaEmpty)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Formula

            ''' <summary>
            ''' Nota has eight groups of 16 indexed columns (DiscNdoCabecalho, FI, FT, MAC, MFMFD,
            ''' MT, PP and PT), 128 in all, plus Averbamentos, Nome and Num_Matricula, giving 131
            ''' properties; AN11's CPP and CT groups are absent.
            ''' </summary>
            Public Class Nota

                ''' <summary>
                ''' Averbamentos is String, while Num_Matricula is Object here, unlike AN11, where
                ''' both are String.
                ''' </summary>
                Public Property Averbamentos As String
                Public Property Disc1doCabecalho As Object
                Public Property Disc2doCabecalho As Object
                Public Property Disc3doCabecalho As Object
                Public Property Disc4doCabecalho As Object
                Public Property Disc5doCabecalho As Object
                Public Property Disc6doCabecalho As Object
                Public Property Disc7doCabecalho As Object
                Public Property Disc8doCabecalho As Object
                Public Property Disc9doCabecalho As Object
                Public Property Disc10doCabecalho As Object
                Public Property Disc11doCabecalho As Object
                Public Property Disc12doCabecalho As Object
                Public Property Disc13doCabecalho As Object
                Public Property Disc14doCabecalho As Object
                Public Property Disc15doCabecalho As Object
                Public Property Disc16doCabecalho As Object
                ''' <summary>
                ''' FI, FT and MAC keep the same names as in AN11's Nota, so these three groups can
                ''' be copied across by matching names.
                ''' </summary>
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
                Public Property FT1 As Object
                Public Property FT2 As Object
                Public Property FT3 As Object
                Public Property FT4 As Object
                Public Property FT5 As Object
                Public Property FT6 As Object
                Public Property FT7 As Object
                Public Property FT8 As Object
                Public Property FT9 As Object
                Public Property FT10 As Object
                Public Property FT11 As Object
                Public Property FT12 As Object
                Public Property FT13 As Object
                Public Property FT14 As Object
                Public Property FT15 As Object
                Public Property FT16 As Object
                Public Property MAC1 As Object
                Public Property MAC2 As Object
                Public Property MAC3 As Object
                Public Property MAC4 As Object
                Public Property MAC5 As Object
                Public Property MAC6 As Object
                Public Property MAC7 As Object
                Public Property MAC8 As Object
                Public Property MAC9 As Object
                Public Property MAC10 As Object
                Public Property MAC11 As Object
                Public Property MAC12 As Object
                Public Property MAC13 As Object
                Public Property MAC14 As Object
                Public Property MAC15 As Object
                Public Property MAC16 As Object
                ''' <summary>
                ''' MFMFD, MT, PP and PT have no counterpart in AN11's Nota; they are new columns to
                ''' fill, not renamed CPP or CT values.
                ''' </summary>
                Public Property MFMFD1 As Object
                Public Property MFMFD2 As Object
                Public Property MFMFD3 As Object
                Public Property MFMFD4 As Object
                Public Property MFMFD5 As Object
                Public Property MFMFD6 As Object
                Public Property MFMFD7 As Object
                Public Property MFMFD8 As Object
                Public Property MFMFD9 As Object
                Public Property MFMFD10 As Object
                Public Property MFMFD11 As Object
                Public Property MFMFD12 As Object
                Public Property MFMFD13 As Object
                Public Property MFMFD14 As Object
                Public Property MFMFD15 As Object
                Public Property MFMFD16 As Object
                Public Property MT1 As Object
                Public Property MT2 As Object
                Public Property MT3 As Object
                Public Property MT4 As Object
                Public Property MT5 As Object
                Public Property MT6 As Object
                Public Property MT7 As Object
                Public Property MT8 As Object
                Public Property MT9 As Object
                Public Property MT10 As Object
                Public Property MT11 As Object
                Public Property MT12 As Object
                Public Property MT13 As Object
                Public Property MT14 As Object
                Public Property MT15 As Object
                Public Property MT16 As Object
                ''' <summary>
                ''' Nome and Num_Matricula are both Object, so either accepts any value without
                ''' conversion.
                ''' </summary>
                Public Property Nome As Object
                Public Property Num_Matricula As Object
                Public Property PP1 As Object
                Public Property PP2 As Object
                Public Property PP3 As Object
                Public Property PP4 As Object
                Public Property PP5 As Object
                Public Property PP6 As Object
                Public Property PP7 As Object
                Public Property PP8 As Object
                Public Property PP9 As Object
                Public Property PP10 As Object
                Public Property PP11 As Object
                Public Property PP12 As Object
                Public Property PP13 As Object
                Public Property PP14 As Object
                Public Property PP15 As Object
                Public Property PP16 As Object
                ''' <summary>
                ''' PT1 to PT16 is the last indexed group; like the others it runs from 1 to 16,
                ''' matching the 16 DiscNdoCabecalho labels by number.
                ''' </summary>
                Public Property PT1 As Object
                Public Property PT2 As Object
                Public Property PT3 As Object
                Public Property PT4 As Object
                Public Property PT5 As Object
                Public Property PT6 As Object
                Public Property PT7 As Object
                Public Property PT8 As Object
                Public Property PT9 As Object
                Public Property PT10 As Object
                Public Property PT11 As Object
                Public Property PT12 As Object
                Public Property PT13 As Object
                Public Property PT14 As Object
                Public Property PT15 As Object
                Public Property PT16 As Object
            End Class
        End Class
    End Class

End Namespace
