Imports System.Reflection

Public Module GizmoxRegistryHelper

    ' === Detecção de erros pesquisados nos Logs! ========================================

    Public Function EhColisaoRegisto(ex As Exception) As Boolean
        ' A string de erro interna ao Gizmox (contém "ContextContainer.RegisterComponent")
        Return TypeOf ex Is ArgumentException AndAlso ex.StackTrace IsNot Nothing AndAlso ex.StackTrace.Contains("ContextContainer.RegisterComponent")
    End Function

    ' === Repetir acção com reparação =====================================================

    Public Sub ExecutaComReparacao(acao As Action)
        ' The When filter runs RepararContadorIds before the catch. If it returns False, the
        ' original exception propagates unchanged, and a failure in the single retry is not caught
        ' here.
        Try
            acao()
        Catch ex As Exception When EhColisaoRegisto(ex) AndAlso RepararContadorIds()
            ' Estado corrigido: repete a mesma operação uma única vez
            acao()
        End Try
    End Sub

    ' === Libertar controlo e limpar referências no catálogo =============================

    Public Sub LibertaControlo(ctrl As Gizmox.WebGUI.Forms.Control)
        If ctrl Is Nothing Then Exit Sub
        ' Remove do parent
        ctrl.Parent?.Controls.Remove(ctrl)
        ' Remove filhos explicitamente
        For Each Filho In ctrl.Controls.Cast(Of Gizmox.WebGUI.Forms.Control)().ToList()
            LibertaControlo(Filho)
        Next
        ctrl.Dispose()
    End Sub

    ' ====================================================================================
    ' RepararContadorIds
    ' ====================================================================================

    Private _tipoContentor As Type
    Private _campoDic As FieldInfo
    Private _campoContador As FieldInfo

    ''' <summary>
    ''' Garante que o próximo Id a ser atribuído a um componente nunca colide
    ''' com um já registado no catálogo interno do Gizmox.
    ''' </summary>
    Public Function RepararContadorIds() As Boolean
        Try
            Dim ctx = Gizmox.WebGUI.Forms.VWGContext.Current
            ' A missing context or property passes Nothing on, and RepararContentor then returns
            ' False.
            Return RepararContentor(ctx?.GetType().GetProperty("CurrentContainer", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(ctx))
        Catch
            ' Silencioso: se algo falhar, abortamos a tentativa de correcção.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Corrige internamente o contador de Ids.
    ''' </summary>
    Private Function RepararContentor(cont As Object) As Boolean
        Try
            If cont Is Nothing Then Return False

            ' Descobre (uma única vez) os membros internos relevantes…
            If cont.GetType() IsNot _tipoContentor Then
                ' DeclaredOnly ignores fields inherited from base types.
                Dim todosCampos = cont.GetType().GetFields(BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.NonPublic)

                ' SingleOrDefault throws if there are several matching fields, and the Catch turns
                ' that into False.
                Dim dic = todosCampos.
                              SingleOrDefault(Function(f) f.FieldType Is GetType(Dictionary(Of Long, Gizmox.WebGUI.Common.Interfaces.IRegisteredComponent)))

                Dim contador = todosCampos.
                                   Where(Function(f) f.FieldType Is GetType(Long)).
                                   ToList()

                ' The counter must be the only Long field, otherwise nothing is cached.
                If dic Is Nothing OrElse contador.Count <> 1 Then Return False

                _campoDic = dic
                _campoContador = contador(0)
                ' The type is assigned last, so the cache counts as valid only after both fields
                ' are set.
                _tipoContentor = cont.GetType()
            End If

            ' Obter o catálogo actual
            Dim catalogo = TryCast(_campoDic.GetValue(cont), Dictionary(Of Long, Gizmox.WebGUI.Common.Interfaces.IRegisteredComponent))
            If catalogo Is Nothing OrElse catalogo.Count = 0 Then Return False

            Dim maxId As Long = catalogo.Keys.Max

            ' Se o contador for inferior ou igual ao maior Id existente, ajusta-o com +1
            If CLng(_campoContador.GetValue(cont)) <= maxId Then _campoContador.SetValue(cont, maxId + 1)
            ' Also True when the counter was unchanged, so the caller still retries once.
            Return True
        Catch
            Return False
        End Try
    End Function

End Module
