Imports System.Reflection
Imports Gizmox.WebGUI.Forms

Namespace InovarMais.Core.Web.Style

    ''' <summary>
    ''' A styler for one kind of control. Apply styles a control once, ForceApply styles it again.
    ''' </summary>
    Public Interface IStyle
        ''' <summary>
        ''' Styler.Walk calls this for a tree styled without force; BaseStyle answers by skipping
        ''' any control it has already recorded.
        ''' </summary>
        Sub Apply(ByVal c As Control)
        ''' <summary>
        ''' Styler.Walk with force and Styler.ForceApplyOne call this; BaseStyle styles the control
        ''' again even if it was styled before.
        ''' </summary>
        Sub ForceApply(ByVal c As Control)
    End Interface

    ''' <summary>
    ''' Styles controls of type T: first the defaults of ApplyDefaultStyles, then, for each name of
    ''' the control's CustomTemplate (names separated by spaces), the styler's own method of that
    ''' name whose parameter takes the control being styled.
    ''' </summary>
    Public MustInherit Class BaseStyle(Of T As Class)
        Implements IStyle

        ''' <summary>
        ''' The controls this styler has styled, held weakly so a dropped control can still be
        ''' collected. Only the presence of a key matters, and the value is Nothing. Styler keeps
        ''' one instance per control type, so this record lasts for the process.
        ''' </summary>
        Private ReadOnly _Styled As New System.Runtime.CompilerServices.ConditionalWeakTable(Of Object, Object)

        ''' <summary>
        ''' Runs before the template methods on every ForceApply, so a template method can override
        ''' what the defaults set.
        ''' </summary>
        Protected Overridable Sub ApplyDefaultStyles(ByVal c As T)
        End Sub

        Public Sub Apply(ByVal c As Control) Implements IStyle.Apply
            Dim dummy As Object = Nothing
            ' A control that is not of type T is never recorded, so Apply on it falls through to
            ' ForceApply each time and stops there.
            If c Is Nothing OrElse _Styled.TryGetValue(c, dummy) Then Return
            ForceApply(c)
        End Sub

        Public Sub ForceApply(ByVal c As Control) Implements IStyle.ForceApply
            Dim target = TryCast(c, T)
            If target Is Nothing Then Return
            Dim dummy As Object = Nothing
            ' The control is recorded before styling starts, so a styling step that throws still
            ' leaves it counted, and a later Apply will not retry it.
            If Not _Styled.TryGetValue(c, dummy) Then _Styled.Add(c, Nothing)
            ApplyDefaultStyles(target)
            Dim template As String = c.CustomTemplate
            If String.IsNullOrWhiteSpace(template) Then Return
            ' Example: the template " Bold  Header" yields Bold, then Header, each looked up and
            ' invoked in that order; a name with no matching method is passed over.
            For Each name In template.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim m = FindTemplateMethod(name, target)
                If m IsNot Nothing Then m.Invoke(Me, New Object() {target})
            Next
        End Sub

        ''' <summary>
        ''' Searches the styler's runtime type first and then each base type, taking only the
        ''' methods declared at that level, so a method in a derived styler hides one of the same
        ''' name higher up; names compare without case.
        ''' </summary>
        Private Function FindTemplateMethod(ByVal name As String, ByVal target As T) As MethodInfo
            Dim t As Type = Me.GetType()
            While t IsNot Nothing
                For Each m In t.GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    If Not String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim ps = m.GetParameters()
                    If ps.Length <> 1 Then Continue For
                    Dim pt = ps(0).ParameterType
                    ' A ByRef parameter reports its type as T&, which no object is an instance of,
                    ' so the type is unwrapped first.
                    If pt.IsByRef Then pt = pt.GetElementType()
                    ' For a Label target, a method taking Control matches and one taking TextBox
                    ' is skipped; within one level, the first fitting overload in reflection's
                    ' order wins.
                    If pt.IsInstanceOfType(target) Then Return m
                Next
                t = t.BaseType
            End While
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Finds, among the loaded assemblies, the stylers of every kind of control, and styles a
    ''' control and all its children with the styler of the nearest kind.
    ''' </summary>
    Public NotInheritable Class Styler

        ''' <summary>
        ''' Filled once by Stylers and then reused, so stylers in assemblies loaded after the first
        ''' styling are not found.
        ''' </summary>
        Private Shared _Stylers As Dictionary(Of Type, IStyle)
        Private Shared ReadOnly _Lock As New Object

        Private Sub New()
        End Sub

        Public Shared Sub Apply(ByVal c As System.Windows.Forms.Control)
            Walk(c, False)
        End Sub

        Public Shared Sub ForceApply(ByVal c As System.Windows.Forms.Control)
            Walk(c, True)
        End Sub

        ''' <summary>Styles the control again, without its children.</summary>
        Public Shared Sub ForceApplyOne(ByVal c As System.Windows.Forms.Control)
            ' Only a control that is also a forms-framework Control is styled.
            Dim gc = TryCast(c, Control)
            If gc Is Nothing Then Return
            Dim s = StylerFor(c.GetType())
            If s IsNot Nothing Then s.ForceApply(gc)
        End Sub

        ''' <summary>
        ''' Depth-first: a control is styled before its children, in the order of its Controls
        ''' collection, and the children are visited even when the parent has no styler.
        ''' </summary>
        Private Shared Sub Walk(ByVal c As System.Windows.Forms.Control, ByVal force As Boolean)
            If c Is Nothing Then Return
            Dim gc = TryCast(c, Control)
            If gc IsNot Nothing Then
                Dim s = StylerFor(c.GetType())
                If s IsNot Nothing Then
                    If force Then s.ForceApply(gc) Else s.Apply(gc)
                End If
            End If
            For Each child As System.Windows.Forms.Control In c.Controls
                Walk(child, force)
            Next
        End Sub

        ''' <summary>
        ''' The styler of the nearest type wins: for a class derived from Button, a Button styler is
        ''' chosen over a Control styler, and only that one runs.
        ''' </summary>
        Private Shared Function StylerFor(ByVal controlType As Type) As IStyle
            Dim all = Stylers()
            Dim t = controlType
            While t IsNot Nothing
                Dim s As IStyle = Nothing
                If all.TryGetValue(t, s) Then Return s
                t = t.BaseType
            End While
            Return Nothing
        End Function

        Private Shared Function Stylers() As Dictionary(Of Type, IStyle)
            SyncLock _Lock
                If _Stylers IsNot Nothing Then Return _Stylers
                Dim found As New Dictionary(Of Type, IStyle)
                For Each asm In AppDomain.CurrentDomain.GetAssemblies()
                    If asm.IsDynamic Then Continue For
                    Dim types As Type()
                    Try
                        types = asm.GetTypes()
                    Catch ex As ReflectionTypeLoadException
                        ' When some types fail to load, the ones that did load are still scanned;
                        ' the failed entries come back as Nothing and are dropped.
                        types = ex.Types.Where(Function(x) x IsNot Nothing).ToArray()
                    End Try
                    For Each t In types
                        If Not t.IsClass OrElse t.IsAbstract OrElse Not GetType(IStyle).IsAssignableFrom(t) Then Continue For
                        ' Activator.CreateInstance below needs a public parameterless constructor
                        ' to make the single shared instance.
                        If t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
                        Dim styled = StyledType(t)
                        ' An IStyle that is not derived from BaseStyle maps to no type and is
                        ' skipped; when two stylers style the same type, the first one met in
                        ' assembly and type order is kept.
                        If styled Is Nothing OrElse found.ContainsKey(styled) Then Continue For
                        found.Add(styled, DirectCast(Activator.CreateInstance(t), IStyle))
                    Next
                Next
                _Stylers = found
                Return _Stylers
            End SyncLock
        End Function

        Private Shared Function StyledType(ByVal stylerType As Type) As Type
            Dim t = stylerType
            While t IsNot Nothing
                ' Example: ButtonStyle Inherits BaseStyle(Of Button) gives Button, and a class
                ' inheriting ButtonStyle also gives Button, so the two compete for the same key.
                If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(BaseStyle(Of )) Then Return t.GetGenericArguments()(0)
                t = t.BaseType
            End While
            Return Nothing
        End Function

    End Class

End Namespace
