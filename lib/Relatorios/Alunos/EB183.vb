' Layout family Relatorios.Alunos.EB183: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB183

    ''' <summary>
    ''' Defines the Telerik report "EB183", which gets its data through three calls. The five-string
    ''' constructor passes each argument to Conteudo.Recebe under its own parameter name. AddSource
    ''' passes an untyped list under "lista". SetToReport passes a TipoRelatorio value under
    ''' "valor1".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB183"
            DocumentName = "EB183"
        End Sub

        ''' <summary>
        ''' All five parameters are String, so passing them in the wrong order still compiles; each
        ''' lands under the key of the position it fills.
        ''' </summary>
        Public Sub New(value As String, anoLetivo As String, to_ddmmyyyy_ZeroPadded As String, to_ddmmyyyy_ZeroPadded4 As String, nomeReduzidoRelatorio As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "value", value)
            Global.Relatorios.Conteudo.Recebe(Me, "anoLetivo", anoLetivo)
            Global.Relatorios.Conteudo.Recebe(Me, "to_ddmmyyyy_ZeroPadded", to_ddmmyyyy_ZeroPadded)
            Global.Relatorios.Conteudo.Recebe(Me, "to_ddmmyyyy_ZeroPadded4", to_ddmmyyyy_ZeroPadded4)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
        End Sub

        ''' <summary>
        ''' Typed As Object, so the compiler accepts any value here, including Nothing.
        ''' </summary>
        Public Sub AddSource(lista As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        Public Sub SetToReport(valor1 As Global.Relatorios.Alunos.EB183.Relatorio.TipoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' With no explicit values, Com_Sabado is 0 and Sem_Sabado is 1, so a default TipoRelatorio
        ''' means Com_Sabado.
        ''' </summary>
        Public Enum TipoRelatorio
            Com_Sabado
            Sem_Sabado
        End Enum
    End Class

End Namespace
