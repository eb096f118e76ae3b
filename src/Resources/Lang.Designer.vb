Option Strict On
Option Explicit On


Namespace Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Web.Application.StronglyTypedResourceProxyBuilder", "14.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Class Lang

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources.Lang", Global.System.Reflection.Assembly.Load("App_GlobalResources"))
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ano.
        '''</summary>
        Friend Shared ReadOnly Property Ano() As String
            Get
                Return ResourceManager.GetString("Ano", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to M.
        '''</summary>
        Friend Shared ReadOnly Property Masculinos() As String
            Get
                Return ResourceManager.GetString("Masculinos", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Nº Neg..
        '''</summary>
        Friend Shared ReadOnly Property NumNeg() As String
            Get
                Return ResourceManager.GetString("NumNeg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Número de negativas por extenso.
        '''</summary>
        Friend Shared ReadOnly Property NumNegaExtenso() As String
            Get
                Return ResourceManager.GetString("NumNegaExtenso", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to P.
        '''</summary>
        Friend Shared ReadOnly Property P() As String
            Get
                Return ResourceManager.GetString("P", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Período.
        '''</summary>
        Friend Shared ReadOnly Property Periodo() As String
            Get
                Return ResourceManager.GetString("Periodo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Períodos.
        '''</summary>
        Friend Shared ReadOnly Property Periodos() As String
            Get
                Return ResourceManager.GetString("Periodos", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to CT_PRI1.
        '''</summary>
        Friend Shared ReadOnly Property PriCiclo() As String
            Get
                Return ResourceManager.GetString("PriCiclo", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
