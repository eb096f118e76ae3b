' Bus message carrying a DtoAlunoPropostoParaEnsinoEspecial object along with its source.
Imports InovarMais.Core.Bus
Imports InovarServices.DALDTOs

Namespace Msg
    Public Class ClicouNoAlunoProcessoNEE
        Inherits InovarMais.Core.Bus.MessageBase

        Private _dto As DtoAlunoPropostoParaEnsinoEspecial

        Public Sub New(Source As String, dto As DtoAlunoPropostoParaEnsinoEspecial)
            MyBase.New(Source)
            Me._dto = dto
        End Sub

        ''' <summary>
        ''' Holds the same object reference the sender passed, not a copy; the public setter lets
        ''' handlers swap it for another.
        ''' </summary>
        Public Property dto As DtoAlunoPropostoParaEnsinoEspecial
            Get
                Return _dto
            End Get
            Set(ByVal value As DtoAlunoPropostoParaEnsinoEspecial)
                _dto = value
            End Set
        End Property
    End Class
End Namespace
