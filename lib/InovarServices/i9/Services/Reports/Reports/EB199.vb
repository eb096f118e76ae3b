Imports InovarMais.Core.Shared

Namespace i9.Services.Reports.Reports

    ''' <summary>The options of the minutes of a class's meeting with the parents (EB199).</summary>
    Public NotInheritable Class EB199

        Private Sub New()
        End Sub

        ''' <summary>The print options of the minutes of the meeting given, for the class and school year given.</summary>
        Public Shared Function GetDtoInput(pkReuniaoEncarregadoEducacao As Integer, anoLectivo As Integer, pkTurma As Integer, folhaSeparada As Boolean, comRodape As Boolean,
                                           comAnexo As Boolean, comDataImpressao As Boolean, formato As DownloadContentType, nomeReduzido As Boolean) As InovarServices.EnsinoBasico.Impressao.EB199.Input
            Return New InovarServices.EnsinoBasico.Impressao.EB199.Input With {
                .PK_ReuniaoEncarregadoEducacao = pkReuniaoEncarregadoEducacao,
                .AnoLectivo = anoLectivo,
                .PK_Turma = pkTurma,
                .FolhaSeparada = folhaSeparada,
                .ComRodape = comRodape,
                .ComAnexo = comAnexo,
                .ComDataImpressao = comDataImpressao,
                .Formato = formato,
                .NomeReduzidoAlunos = nomeReduzido}
        End Function

    End Class

End Namespace
