Namespace Caracterizacao.Helpers

    ''' <summary>The kind of teaching a characterisation is made for.</summary>
    Public Enum TipoDeEnsino
        PorDefinir
        Profissional
        ENSINO_PROFISSIONAL
    End Enum

End Namespace

Namespace GUICaracterizacao

    ''' <summary>
    ''' What the characterisation prints about the installation: the school's logo, footer image,
    ''' name and contacts, the school year, the kind of teaching and the questionnaires in use (by
    ''' questionnaire id, the classes that use it).
    ''' </summary>
    Public Class AppHelper
        Public Property ImagemEcola As Byte()
        Public Property ImagemRodape As Byte()
        Public Property NomeEsolaImpressao As String
        Public Property Morada As String
        Public Property Telefone As String
        Public Property Fax As String
        Public Property Email As String
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property TipoDeEnsino As Caracterizacao.Helpers.TipoDeEnsino
        Public Property IDsQuestionariosUsados As Dictionary(Of String, List(Of String))
    End Class

End Namespace
