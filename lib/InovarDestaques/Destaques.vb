Namespace InovarDestaques

    ''' <summary>The highlights menu of an application.</summary>
    Public NotInheritable Class MenuDestaquesVM

        Private Sub New()
        End Sub

        ''' <summary>The key under which the highlights of an application for a school year are kept.</summary>
        Public Shared Function GeraChave(ByVal anoLetivo As Integer, ByVal aplicacao As String) As String
            Return String.Format("Destaques_{0}_{1}", aplicacao, anoLetivo)
        End Function

    End Class

    ''' <summary>
    ''' The highlights the application keeps in memory, one section per application and school
    ''' year; Reset forgets them so that they are read again.
    ''' </summary>
    Public Class ApplicationDestaquesHelper

        Private ReadOnly _Seccoes As New Dictionary(Of String, Destaques.SeccaoDeDestaquesDaAplicacao)

        Public Sub Reset()
            SyncLock _Seccoes
                _Seccoes.Clear()
            End SyncLock
        End Sub

    End Class

End Namespace

Namespace InovarDestaques.Destaques

    ''' <summary>The highlights section of an application for a school year.</summary>
    Public Class SeccaoDeDestaquesDaAplicacao

        Public Sub New()
        End Sub

        Public Sub New(ByVal anoLetivo As Integer, ByVal aplicacao As String)
            Me.AnoLetivo = anoLetivo
            Me.Aplicacao = aplicacao
        End Sub

        Public Property AnoLetivo As Integer

        Public Property Aplicacao As String

    End Class

End Namespace
