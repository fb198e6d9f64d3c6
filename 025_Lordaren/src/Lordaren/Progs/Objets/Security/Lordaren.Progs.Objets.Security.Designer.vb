Option Strict On
Option Explicit On

Imports System

Namespace Lordaren.Progs.Objets.Security
    
    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Lordaren_Progs_Objets_Security
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Lordaren_Progs_Objets_Security", GetType(Lordaren_Progs_Objets_Security).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le {0} {1} n&apos;est pas compatible avec le mode d&apos;exécution {2}. Pour plus d&apos;informations sur les contextes d&apos;exécution, voir l&apos;aide cosommateur: GUID-5C91F02E-0721-40B2-80F3-D99F489A0631.
        '''</summary>
        Friend Shared ReadOnly Property ContexteInitialisationExceptionMessageFull() As String
            Get
                Return ResourceManager.GetString("ContexteInitialisationExceptionMessageFull", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le mode d&apos;exécution {0} n&apos;est pas compatible avec le site {1}. Pour plus d&apos;informations sur les contextes d&apos;exécution, voir l&apos;aide cosommateur: GUID-5C91F02E-0721-40B2-80F3-D99F489A0631.
        '''</summary>
        Friend Shared ReadOnly Property ContexteInitialisationExceptionMessageModeOnly() As String
            Get
                Return ResourceManager.GetString("ContexteInitialisationExceptionMessageModeOnly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le {0} {1} n&apos;est pas compatible avec le mode {2}. Pour plus d&apos;informations sur les contextes d&apos;exécution, voir l&apos;aide cosommateur: GUID-5C91F02E-0721-40B2-80F3-D99F489A0631.
        '''</summary>
        Friend Shared ReadOnly Property ContexteInitialisationExceptionMessageSiteOnly() As String
            Get
                Return ResourceManager.GetString("ContexteInitialisationExceptionMessageSiteOnly", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
