Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module ReflectionExtensions

        ''' <summary>The concrete classes of the assembly that implement or inherit the given type.</summary>
        <Extension>
        Public Function GetImplementors(ByVal asm As Assembly, ByVal baseType As Type) As IEnumerable(Of Type)
            Dim types As Type()
            Try
                ' When some types cannot load, GetTypes throws instead of returning.
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                ' The exception's Types array holds Nothing for each type that failed to load; the
                ' loadable ones are kept, so one bad type does not empty the result.
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            ' Interfaces, abstract classes and structures are left out; baseType itself is
            ' included when it is a concrete class.
            Return types.Where(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso baseType.IsAssignableFrom(t)).ToList()
        End Function

    End Module

End Namespace
