' Bundles a print-everything flag, a list of integers in lTurmas and a DownloadContentType, all
' set once by the constructor.
Imports System.Collections.Generic
Imports InovarMais.Core.Shared
Public Class RetornoRegimeAlimentarParaImpressao
    Public Property ImprimirTudo As Boolean
    Public Property lTurmas As List(Of Integer)
    Public Property DownloadContentType As DownloadContentType

    Public Sub New(_imprimirTudo As Boolean,
                   _lTurmas As List(Of Integer),
                   _DownloadContentType As DownloadContentType)
        Me.ImprimirTudo = _imprimirTudo
        ' The list reference is stored as passed, so later changes the caller makes to that list
        ' show through here.
        Me.lTurmas = _lTurmas
        Me.DownloadContentType = _DownloadContentType
    End Sub

End Class
