' Message that carries an array of NivelEnsino values, stored by reference and exposed read-only,
' along with the source string handed to MessageBase.
Imports InovarMais.Core.Bus
Imports InovarServices.EnsinoBasico

Namespace Msg.Habilitacao
Public Class AlterouHabilitacaoXCiclo
    Inherits MessageBase
    Public Sub New(ByVal source As String, levels As NivelEnsino())
        MyBase.New(source)
        _Levels = levels
    End Sub

    Private _Levels As NivelEnsino()

    Public ReadOnly Property Levels As NivelEnsino()
        Get
            Return _Levels
        End Get
    End Property
End Class
End Namespace
