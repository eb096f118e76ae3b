' Bus message that can carry a DataTable behind a read-only property. The one-argument constructor
' leaves that table Nothing, and the two-argument one stores the given table reference.
Imports InovarMais.Core.Bus

Namespace Msg
    Public Class ReportButtonsVisibilityStateChanged
        Inherits MessageBase

        Private Property _Dic_CertificacaoAnterior As DataTable
        Public ReadOnly Property Dic_CertificacaoAnterior() As DataTable
            Get
                Return _Dic_CertificacaoAnterior
            End Get
        End Property

        Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub

        Sub New(ByVal source As String, _dic As DataTable)
            MyBase.New(source)
            _Dic_CertificacaoAnterior = _dic
        End Sub

    End Class

End Namespace
