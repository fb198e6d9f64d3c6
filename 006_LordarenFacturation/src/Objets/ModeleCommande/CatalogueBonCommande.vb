' Builds and serves one process-wide catalogue of BonCommande models, loaded lazily. LoadAllBons
' scans the loaded Lordaren.* assemblies and the Lordaren.* assemblies they reference directly. It
' instantiates each sealed BaseGroupeBons subclass and stores its Bons in a dictionary keyed by
' OrganismeUniqueId. NewInstance creates the single instance and runs the first load under a
' shared lock. Every lookup calls LoadAllBons first, which returns at once while the load flag is
' set, and ReloadAllBons clears that flag to force a rebuild. Lookups by Prestation or
' CategoriePrestation regroup the main dictionary on each call through the nested dictionary
' classes.
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace Objets.ModeleCommande
''' <summary>
''' Catalogue of order-form models shared by the whole process, keyed by OrganismeUniqueId and
''' filled by reflection over the Lordaren.* assemblies.
''' </summary>
Public NotInheritable Class CatalogueBonCommande

#Region "NewInstance / Constructor"
    ''' <summary>
    ''' The single instance; it is created only by NewInstance because the constructor is private.
    ''' </summary>
    Private Shared _Instance As CatalogueBonCommande
    ''' <summary>
    ''' Guards both creation and loading. Monitor locks are reentrant, so ReloadAllBons and
    ''' NewInstance can call LoadAllBons while they already hold this lock.
    ''' </summary>
    Private Shared ReadOnly _Mylock As New Object()
    Private Sub New()

    End Sub
    ''' <summary>
    ''' Forces a full rescan. The flag is cleared and the nested LoadAllBons runs inside the same
    ''' lock, so no other caller can see the cleared flag before the dictionary is rebuilt.
    ''' </summary>
    Public Sub ReloadAllBons()
        SyncLock _Mylock
            _LoadedGroupBons = False
            LoadAllBons()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Runs the scan at most once per flag reset. The dictionary is built in a local variable and
    ''' published in Finally together with the flag. On the three caught exceptions the catalogue
    ''' becomes empty instead of partly filled, and the user is shown the exception. No new attempt
    ''' is made until ReloadAllBons is called.
    ''' </summary>
    Private Sub LoadAllBons()
        SyncLock _Mylock
        If Not _LoadedGroupBons Then
            ' init
            Dim dic As New BonCommandeDictionary()
            Try
                ' Keyed by FullName, so an assembly found both as loaded and as a reference is
                ' scanned only once.
                Dim assemblyList As New Dictionary(Of String, Reflection.Assembly)
                For Each assembly As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                    If (assembly.GetName().Name.StartsWith("Lordaren.", StringComparison.Ordinal)) Then
                        If Not assemblyList.ContainsKey(assembly.FullName) Then assemblyList.Add(assembly.FullName, assembly)
                        ' Cas des assemblys indirectement référencés
                        For Each _nAss As Reflection.AssemblyName In assembly.GetReferencedAssemblies()
                            If _nAss.Name.StartsWith("Lordaren.", StringComparison.Ordinal) AndAlso Not assemblyList.ContainsKey(_nAss.FullName) Then
                                ' Referenced Lordaren.* assemblies are loaded explicitly because
                                ' the app domain only lists assemblies already loaded. Only one
                                ' level of references is followed.
                                assemblyList.Add(_nAss.FullName, Reflection.Assembly.Load(_nAss.FullName))
                            End If
                        Next
                    End If
                Next

                ' Only types that derive from BaseGroupeBons and are sealed are instantiated; open
                ' intermediate classes fail the IsSealed test and are skipped.
                Dim tModele As Type = GetType(BaseGroupeBons), tablObj As Type

                ' Boucle sur les différents assembly afin de faire remonter les fichiers de bons de commande
                For Each assembly As Reflection.Assembly In assemblyList.Values
                    ' Récupération des différents objets métier disponibles dans l'assembly
                    For Each obj As Type In assembly.GetTypes()
                        ' Init
                        tablObj = Nothing
                        ' Si l'entreprise est concernée :
                        ' implémentation de la classe de base
                        If (obj.IsSubClassOfType(tModele) And obj.IsSealed) Then tablObj = obj
                        ' Si c'est le cas, on procède au chargement de la structure de bons
                        If (tablObj IsNot Nothing) Then
                            ' Initialisation de la liste des bons
                            Dim family As Object = tablObj.CreateInstance()
                            ' A matching type that yields no instance stops the whole scan with an
                            ' InvalidOperationException.
                            If (family Is Nothing) Then Throw New InvalidOperationException("Le type <{0}> n'a pa pu être chargé en vue de la récupération des groupes de bon de commande.".ToFormatInvariant(tablObj.FullName))
                            ' On procède au chargement de l'objet
                            Dim b As BaseGroupeBons = DirectCast(family, BaseGroupeBons)
                            If (b IsNot Nothing) Then
                                ' Récupération des bons
                                ' On boucle...
                                For Each bon As BonCommande In b.Bons
                                    ' On a duplicate OrganismeUniqueId the first bon wins and
                                    ' later ones are dropped without notice. Which bon is kept
                                    ' therefore depends on the order in which assemblies and types
                                    ' are enumerated.
                                    If Not dic.ContainsKey(bon.OrganismeUniqueId) Then dic.Add(bon.OrganismeUniqueId, bon)
                                Next
                            End If
                        End If
                    Next
                Next
            Catch argEx As ArgumentException
                dic = New BonCommandeDictionary()
                Call UserMessage.MessageException(argEx)
            Catch nsEx As NotSupportedException
                dic = New BonCommandeDictionary()
                Call UserMessage.MessageException(nsEx)
            Catch ambEx As Reflection.AmbiguousMatchException
                dic = New BonCommandeDictionary()
                Call UserMessage.MessageException(ambEx)
            Finally
                ' Runs on success and on the caught exceptions alike. It publishes the result and
                ' sets the flag, so later lookups skip the scan.
                _DicAllBons = dic
                _LoadedGroupBons = True
            End Try
        End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Lazy singleton. The first caller creates the instance and loads the catalogue while holding
    ''' the lock, so concurrent first calls cannot create two instances or load twice.
    ''' </summary>
    Public Shared Function NewInstance() As CatalogueBonCommande
        SyncLock _Mylock
            If (_Instance Is Nothing) Then
                ' Instanciation
                _Instance = New CatalogueBonCommande
                ' Chargement du catalogue
                _Instance.LoadAllBons()
            End If
            ' ---
            Return _Instance
        End SyncLock
    End Function
#End Region

#Region "Bon(s) / Prestation(s) / CategoriePrestation(s)"
    ''' <summary>
    ''' Set by LoadAllBons when a load attempt ends; only ReloadAllBons clears it.
    ''' </summary>
    Private _LoadedGroupBons As Boolean
    Private _DicAllBons As BonCommandeDictionary


    ''' <summary>
    ''' Exact-key lookup on OrganismeUniqueId, made after ensuring the catalogue is loaded.
    ''' </summary>
    Public Function BonExists(organismeUniqueId As String) As Boolean
        Call LoadAllBons()
        If (_DicAllBons Is Nothing) Then Throw New InvalidOperationException("Le dictionnaire des bons de commande n'est pas correctement initialisé.")
        ' ---
        Return _DicAllBons.ContainsKey(organismeUniqueId)
    End Function
    ''' <summary>
    ''' Returns Nothing instead of throwing when the id is unknown.
    ''' </summary>
    Public Function GetBon(organismeUniqueId As String) As BonCommande
        Call LoadAllBons()
        If (_DicAllBons Is Nothing) Then Throw New InvalidOperationException("Le dictionnaire des bons de commande n'est pas correctement initialisé.")
        ' ---
        Dim dic As BonCommandeDictionary = _DicAllBons
        Return If(dic.ContainsKey(organismeUniqueId), dic(organismeUniqueId), Nothing)
    End Function

    ''' <summary>
    ''' True when the date-based selection in GetBon finds a bon.
    ''' </summary>
    Public Function BonExists(prest As Prestation, an As Annee, dtValeur As Date) As Boolean
        Return GetBon(prest, an, dtValeur) IsNot Nothing
    End Function
    ''' <summary>
    ''' Keeps the prestation's bons whose Annee equals an. A single match is returned whatever
    ''' dtValeur is. Otherwise the bons are sorted by MinDate, then Ordre, and the first whose
    ''' inclusive MinDate–MaxDate range contains dtValeur wins; if none does, the last in that order
    ''' is returned. Example: one bon covers the first half of the year and one the second. If
    ''' dtValeur falls in the second half, the first is skipped and the second is returned. If
    ''' dtValeur falls after both ranges, the second is returned as the last.
    ''' </summary>
    Public Function GetBon(prest As Prestation, an As Annee, dtValeur As Date) As BonCommande
        If (prest Is Nothing) Then Throw New ArgumentNullException("prest")
        If (an Is Nothing) Then Throw New ArgumentNullException("an")
        ' Comparing with Nothing tests against the default Date value, so an uninitialised date is
        ' rejected.
        If (dtValeur = Nothing) Then Throw New ArgumentNullException("dtValeur")
        ' ---
        Dim result As BonCommande

        Dim coll As BonCommandeCollection = GetBons(prest)
        ' A prestation with no bon gives Nothing.
        If (coll Is Nothing) OrElse (coll.Count() = 0) Then
            result = Nothing
        Else
            Dim list As New List(Of BonCommande)
            For Each bon As BonCommande In coll
                If (bon.Annee = an) Then list.Add(bon)
            Next
            ' ---
            If (list.Count() = 1) Then
                ' Un seul élément : pas de tri
                result = list(0)
            Else
                ' Tri
                Dim listReorder As IOrderedEnumerable(Of BonCommande) = list.OrderBy(Function(b) b.MinDate).ThenBy(Function(b) b.Ordre)
                For Each bon As BonCommande In listReorder
                    If (dtValeur >= bon.MinDate) And (dtValeur <= bon.MaxDate) Then
                        result = bon
                        Exit For
                    End If
                Next
                ' ---
                If (result Is Nothing) Then result = listReorder(listReorder.Count() - 1)
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' The per-prestation dictionary is rebuilt from all bons on every call.
    ''' </summary>
    Public Function BonsExists(prest As Prestation) As Boolean
        If (prest Is Nothing) Then Throw New ArgumentNullException("prest")
        Call LoadAllBons()
        If (_DicAllBons Is Nothing) Then Throw New InvalidOperationException("Le dictionnaire des bons de commande n'est pas correctement initialisé.")
        ' ---
        Return _DicAllBons.ToPrestationDictionary().ContainsKey(prest.IdPrestation)
    End Function
    Public Function GetBons(prest As Prestation) As BonCommandeCollection
        If (prest Is Nothing) Then Throw New ArgumentNullException("prest")
        Call LoadAllBons()
        If (_DicAllBons Is Nothing) Then Throw New InvalidOperationException("Le dictionnaire des bons de commande n'est pas correctement initialisé.")
        ' ---
        Dim _dic As BonsPrestationDictionary = _DicAllBons.ToPrestationDictionary()
        ' ---
        Return If(_dic.ContainsKey(prest.IdPrestation), _dic(prest.IdPrestation), Nothing)
    End Function

    Public Function BonsExists(catPrest As CategoriePrestation) As Boolean
        If (catPrest Is Nothing) Then Throw New ArgumentNullException("catPrest")
        Call LoadAllBons()
        If (_DicAllBons Is Nothing) Then Throw New InvalidOperationException("Le dictionnaire des bons de commande n'est pas correctement initialisé.")
        ' ---
        Return _DicAllBons.ToCategoriePrestationDictionary().ContainsKey(catPrest.TextIdentifier)
    End Function
    Public Function GetBons(catPrest As CategoriePrestation) As BonCommandeCollection
        If (catPrest Is Nothing) Then Throw New ArgumentNullException("catPrest")
        Call LoadAllBons()
        If (_DicAllBons Is Nothing) Then Throw New InvalidOperationException("Le dictionnaire des bons de commande n'est pas correctement initialisé.")
        ' ---
        Dim _dic As BonsCategorieDictionary = _DicAllBons.ToCategoriePrestationDictionary()
        ' ---
        Return If(_dic.ContainsKey(catPrest.TextIdentifier), _dic(catPrest.TextIdentifier), Nothing)
    End Function
    ''' <summary>
    ''' Unlike GetBons(catPrest), this never returns Nothing: an unknown category gives an empty
    ''' collection. It keeps the bons whose Annee equals an, ordered by Ordre and then by
    ''' LibellePrestation.
    ''' </summary>
    Public Function GetBons(catPrest As CategoriePrestation, an As Annee) As BonCommandeCollection
        If (an Is Nothing) Then Throw New ArgumentNullException("an")
        If (catPrest Is Nothing) Then Throw New ArgumentNullException("catPrest")
        ' ---
        Dim result As BonCommandeCollection

        Dim coll As BonCommandeCollection = GetBons(catPrest)
        If (coll Is Nothing) Then
            result = BonCommandeCollection.NewInstance()
        Else
            result = BonCommandeCollection.NewInstance(coll.Where(Function(bon As BonCommande) bon.Annee = an).Select(Function(bon As BonCommande) bon).OrderBy(Function(bon As BonCommande) bon.Ordre). _
                    ThenBy(Function(bon As BonCommande) bon.LibellePrestation))
        End If

        Return result
    End Function
#End Region

#Region "Dictionnaires"
    ''' <summary>
    ''' Main store keyed by OrganismeUniqueId. Its two conversions regroup the same BonCommande
    ''' objects by prestation id or by category identifier, building new collections on every call.
    ''' </summary>
    Private NotInheritable Class BonCommandeDictionary
        Inherits Dictionary(Of String, BonCommande)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Example: bons a and b with IdPrestation 5 and bon c with 7 give {5: [a, b], 7: [c]},
        ''' each list in the dictionary's enumeration order.
        ''' </summary>
        Public Function ToPrestationDictionary() As BonsPrestationDictionary
            Dim result As New BonsPrestationDictionary()
            Dim idPrest As Integer
            For Each bon As BonCommande In Values
                idPrest = bon.Prestation.IdPrestation
                If Not result.ContainsKey(idPrest) Then result.Add(idPrest, BonCommandeCollection.NewInstance())
                result(idPrest).Add(bon)
            Next
            Return result
        End Function
        Public Function ToCategoriePrestationDictionary() As BonsCategorieDictionary
            Dim result As New BonsCategorieDictionary()
            Dim idCategorie As String
            For Each bon As BonCommande In Values
                ' Groups on the TextIdentifier of each bon's prestation category, which is the key
                ' that GetBons(catPrest) and BonsExists(catPrest) look up.
                idCategorie = bon.Prestation.Categorie.TextIdentifier
                If Not result.ContainsKey(idCategorie) Then result.Add(idCategorie, BonCommandeCollection.NewInstance())
                result(idCategorie).Add(bon)
            Next
            Return result
        End Function
    End Class

    Private NotInheritable Class BonsPrestationDictionary
        Inherits Dictionary(Of Integer, BonCommandeCollection)

        Public Sub New()

        End Sub
    End Class

    Private NotInheritable Class BonsCategorieDictionary
        Inherits Dictionary(Of String, BonCommandeCollection)

        Public Sub New()

        End Sub
    End Class
#End Region

End Class
End Namespace
