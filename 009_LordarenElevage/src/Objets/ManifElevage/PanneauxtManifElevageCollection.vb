Imports GallaTor.Extensions
Imports Lordaren.Elevage.Editions.Publipostages
Imports System.Runtime.Serialization

Namespace Objets.ManifElevage
  ''' <summary>
  ''' Collection de Modèles de Panneaux d'une manifestation
  ''' </summary>
  ''' <remarks>Gère la récupération des modèles de panneaux définis dans l'assembly</remarks>
  <Serializable()> _
  Public NotInheritable Class PanneauxtManifElevageCollection
    Inherits GallaTor.Objets.Core.BaseGenericCollection(Of Editions.Publipostages.PanneauBovinBasePublipostage)

#Region " Constructeurs "

    Private Sub New()
      MyBase.New()
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Methodes techniques "

    ''' <summary>
    ''' Sélectionne toutes les entrées
    ''' </summary>
    Public Sub SelectAll()
      InternalSelect(True)
    End Sub

    Public Sub SelectNone()
      InternalSelect(False)
    End Sub

    Private Sub InternalSelect(ByVal bSel As Boolean)
      For Each objetPanneau As PanneauBovinBasePublipostage In Items
        objetPanneau.Selected = bSel
      Next
    End Sub

#End Region

#Region "  Membres statiques  "

    Private Shared _Instance As PanneauxtManifElevageCollection
    Private Shared ReadOnly _Mylock As New Object

    ''' <summary>
    ''' Retourne une nouvelle instance de la collection avec l'intégralité des elements
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function NewInstance() As PanneauxtManifElevageCollection
      ' The lock makes the template scan run once. Every later call returns that same shared
      ' object, so Selected flags set through SelectAll or SelectNone are seen by all callers.
      SyncLock (_Mylock)
        If _Instance Is Nothing Then
          ' SortedDictionary.Values yields the templates in ascending CodeModele order.
          _Instance = NewInstance(LoadPanneaux.Values)
        End If
        Return _Instance
      End SyncLock
    End Function

    Private Shared Function NewInstance(ByVal queryResult As IEnumerable(Of PanneauBovinBasePublipostage)) As PanneauxtManifElevageCollection
      Dim PanneauxCollection As New PanneauxtManifElevageCollection
      PanneauxCollection.InitializeCollection(queryResult)
      Return PanneauxCollection
    End Function

    ''' <summary>
    ''' Retourne une collection LazyLoad de l'ensemble des panneaux disponibles dans l'assembly, triés par leur codemodele
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function LoadPanneaux() As SortedDictionary(Of Integer, PanneauBovinBasePublipostage)
      '' on récupère les types des types dont hérite la déclaration des panneaux
      Dim collPanneaux As New SortedDictionary(Of Integer, PanneauBovinBasePublipostage)
      Dim assemblyFullName As String = System.Reflection.Assembly.GetExecutingAssembly.FullName
      Try
        '' Liste les assembly ouvert sur la machine
        Dim listAssemblies As New List(Of String)
        ' Only this assembly and the assemblies already loaded into the AppDomain that reference
        ' it are scanned. Anything loaded after the first call is never picked up, because the
        ' result is cached.
        listAssemblies.Add(assemblyFullName)
        For Each assembly As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
          For Each name As System.Reflection.AssemblyName In assembly.GetReferencedAssemblies()
            ' The FullName comparison includes version and public key, so a reference to another
            ' build of this assembly does not match.
            If name.FullName = assemblyFullName Then
              listAssemblies.Add(assembly.FullName)
            End If
          Next name
        Next assembly
        For Each assemblyName As String In listAssemblies
          '' on charge l'assembly <assemblyName>
          Dim assemblyWork As System.Reflection.Assembly = System.Reflection.Assembly.Load(assemblyName)
          '' on récupère tous les types de l'assembly
          Dim listTypes As Type() = assemblyWork.GetTypes
          '' On parcourt tous les types définis dans l'assembly
          For Each typeReference As Type In listTypes
            Dim active As Boolean = False
            ' Only sealed subclasses are instantiated. A non-sealed intermediate base class is
            ' skipped even when it derives from PanneauBovinBasePublipostage.
            If GallaTor.Extensions.TypeExtensions.IsSubClassOfType(typeReference, GetType(PanneauBovinBasePublipostage)) _
              And typeReference.IsSealed Then
              active = True
            End If
            If active Then
              '' si la classe héritage de la classe panneaubovinBaseobjet
              '' on essaie de créer une instance
              Dim pnxCrees As Object = GallaTor.Extensions.TypeExtensions.CreateInstance(typeReference)
              ' This InvalidOperationException is not one of the caught types, so it propagates
              ' out of NewInstance.
              If pnxCrees Is Nothing Then
                Throw New InvalidOperationException("Le type <{0}> n'a pa pu être chargé en vue de récupération de ses caractéristiques d'édition.".ToFormatInvariant(typeReference.FullName))
              End If
              Dim objetPanneau As PanneauBovinBasePublipostage = DirectCast(pnxCrees, PanneauBovinBasePublipostage)
              ' Templates whose Active is False are left out. CodeModele is the key, so two active
              ' templates with the same code make Add throw ArgumentException.
              If objetPanneau.Active Then
                collPanneaux.Add(objetPanneau.CodeModele, objetPanneau)
              End If
            End If
          Next
        Next
      Catch Ex As ArgumentException
        ' Any of these three exceptions discards every template found so far. The empty dictionary
        ' is then what NewInstance caches for the rest of the process.
        collPanneaux = New SortedDictionary(Of Integer, PanneauBovinBasePublipostage)
        GallaTor.UI.Core.UserMessage.MessageException(Ex)
      Catch Ex As NotSupportedException
        collPanneaux = New SortedDictionary(Of Integer, PanneauBovinBasePublipostage)
        GallaTor.UI.Core.UserMessage.MessageException(Ex)
      Catch Ex As Reflection.AmbiguousMatchException
        collPanneaux = New SortedDictionary(Of Integer, PanneauBovinBasePublipostage)
        GallaTor.UI.Core.UserMessage.MessageException(Ex)
      End Try
      Return collPanneaux
    End Function

#End Region

  End Class

End Namespace
