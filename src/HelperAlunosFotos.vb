' Serves student photos as bytes or image handles from a shared in-memory cache keyed by id. On a
' request, AddToCacheFotosAlunos fetches only the ids not yet cached in one ImagensService call,
' and then the requested entries are copied out. Every read and write of the dictionary happens
' under the same lock. Nothing in this class removes cache entries.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Resources
Imports InovarMais.Core.Web
Imports InovarServices
Imports InovarAlunos.EmbeddedResources
Public Class HelperAlunosFotos

    ''' <summary>
    ''' Loaded once, when the class is first used.
    ''' </summary>
    Public Shared ReadOnly DefaultImage As AssemblyResourceHandle = MyResources.GetImage(MyResourcesImages.UserDefaultPhoto)


    Private Shared Property AlunosFotos As New Dictionary(Of Integer, Byte())
    Private Shared lock As New Object()

    ''' <summary>
    ''' When no photo is found, returns DefaultImage by default, or Nothing when defaultImageIfEmpty
    ''' is False.
    ''' </summary>
    Public Shared Function GetFotoAlunoAsResourceHandle(id As Integer, Optional defaultImageIfEmpty As Boolean = True) As ResourceHandle
        ' Read under the cache's lock, as GetFotosAlunos reads it.
        Dim fotos = GetFotosAlunos({id})

        If fotos.ContainsKey(id) Then
            Return New ImageResourceHandle(fotos(id), "")
        End If

        If defaultImageIfEmpty Then
            Return DefaultImage
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an empty array rather than Nothing when the id has no photo.
    ''' </summary>
    Public Shared Function GetFotoAluno(id As Integer) As Byte()
        Dim fotos = GetFotosAlunos({id})

        If fotos.ContainsKey(id) Then
            Return fotos(id)
        End If

        Return New Byte() {}
    End Function

    ''' <summary>
    ''' The height goes through CInt, which rounds to the nearest integer with ties to even: 80.5
    ''' becomes 80 and 81.5 becomes 82. Ids with no photo are absent from the result.
    ''' </summary>
    Public Shared Function GetFotosAlunos(ids As IEnumerable(Of Integer), resizeHeight As Double) As Dictionary(Of Integer, Byte())
        Dim res = GetFotosAlunos(ids)
        Dim _res As New Dictionary(Of Integer, Byte())

        For Each kvp In res
            _res(kvp.Key) = Extensions.TryResizeImageH(kvp.Value, CInt(resizeHeight))
        Next

        Return _res
    End Function

    ''' <summary>
    ''' A Nothing or empty input returns an empty dictionary. The ids are materialised once, then
    ''' used both to fill the cache and to copy the matching entries.
    ''' </summary>
    Public Shared Function GetFotosAlunos(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, Byte())
        Dim _res As New Dictionary(Of Integer, Byte())

        If ids Is Nothing OrElse Not ids.Any() Then
            Return _res
        End If

        Dim _ids = ids.ToList()

        AddToCacheFotosAlunos(_ids)

        SyncLock (lock)
            For Each id In _ids
                If AlunosFotos.ContainsKey(id) Then
                    _res(id) = AlunosFotos(id)
                End If
            Next
        End SyncLock

        Return _res
    End Function

    Public Shared Function ResizeFoto(foto() As Byte, height As Double) As ImageResourceHandle
        Return MyResources.GetImageHandlerFromBytes(foto, 0, CInt(height))
    End Function

    ''' <summary>
    ''' Selecting the missing ids and fetching them both happen while the lock is held, so
    ''' concurrent callers wait instead of querying the same ids twice.
    ''' </summary>
    Private Shared Sub AddToCacheFotosAlunos(ids As IEnumerable(Of Integer))
        If ids Is Nothing OrElse Not ids.Any() Then
            Return
        End If

        SyncLock (lock)
            ' Except also drops duplicate ids, so each missing id is queried once.
            Dim idsToquery = ids.ToList().Except(AlunosFotos.Keys).ToList()

            If Not idsToquery.Any() Then
                Return
            End If

            Dim res = New InovarServices.EnsinoBasico.ImagensService().DaFotosAlunos(idsToquery)

            For Each kvp In res
                AlunosFotos(kvp.Key) = kvp.Value
            Next
        End SyncLock
    End Sub


End Class
