Imports System.Collections.ObjectModel
Imports System.Reflection
Imports GallaTor.Extensions
Imports GallaTor.Objets.References

Namespace Objets.ModeleCotisation

    ''' <summary>
    ''' Représente le catalogue du programme des bons de cotisations.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public NotInheritable Class CatalogueBonCotisation

#Region " Singleton "

        ''' <summary>
        ''' Guards creation of the single instance; only NewInstance takes this lock.
        ''' </summary>
        Private Shared ReadOnly _Mylock As New Object()
        Private Shared _Instance As CatalogueBonCotisation

        ''' <summary>
        ''' Private, so the only instance comes from NewInstance, which fills it when it creates it.
        ''' </summary>
        Private Sub New()
            ' Nothing Done to avoid instanciation
        End Sub

        ''' <summary>
        ''' Permet de recharger la liste des descriptifs.
        ''' </summary>
        Public Sub ReloadAllBons()
            ' Réinitialisation de la liste et construction
            _DicAllBons = Nothing
            ' Clearing the flag is what makes LoadAllBons scan again instead of returning at once.
            _LoadedBons = False
            LoadAllBons()
        End Sub

        ''' <summary>
        ''' The first call creates and scans under the lock. Later calls return the same loaded
        ''' instance.
        ''' </summary>
        Public Shared Function NewInstance() As CatalogueBonCotisation
            SyncLock _Mylock
                If _Instance Is Nothing Then
                    _Instance = New CatalogueBonCotisation()
                    _Instance.LoadAllBons()
                End If
                Return _Instance
            End SyncLock
        End Function

#End Region

        ''' <summary>
        ''' Contient la liste des bons classé par UniqueId de bon.
        ''' </summary>
        Private _DicAllBons As BonCotisationDictionary
        Private _LoadedBons As Boolean

        ''' <summary>
        ''' Builds the catalogue once. Finally sets the flag even when the scan fails, so a failed
        ''' scan is not retried until ReloadAllBons. Exceptions other than the three caught below
        ''' propagate and leave whatever bons were added before the throw.
        ''' </summary>
        Private Sub LoadAllBons()
            ' Déjà chargé
            If _LoadedBons Then
                Return
            End If

            ' Initialsation du dictionnaire
            _DicAllBons = New BonCotisationDictionary()

            Try
                ' Recherche de toutes les dlls du programme
                ' NB $ : si une dll n'est pas chargée par héritage ou instanciation, elle ne sera pas référencée dans l'AppDomaine
                '   pour palier à cet effet secondaire, le chargement des assemblies se fait en deux passes
                ' - récupération des assemblies listés
                ' - chargement des assemblies référencés par les assemblies récupérés (si pas déjà présent)
                Dim lstAss As New Dictionary(Of String, Assembly)()
                ' The AppDomain list is read only once, so the references of an assembly loaded
                ' below are not walked: discovery goes one level deep. The "Lordaren." prefix is
                ' matched case-sensitively.
                For Each ass As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                    ' On ne charge que les dll lordaren 
                    If ass.GetName().Name.StartsWith("Lordaren.", StringComparison.Ordinal) Then
                        ' Ajout au dictionnaire s'il n'y est pas déjà
                        If Not lstAss.ContainsKey(ass.FullName) Then
                            lstAss.Add(ass.FullName, ass)
                        End If

                        ' Chargement des références
                        For Each refAssName As AssemblyName In ass.GetReferencedAssemblies()
                            ' Si c'est un dll lordaren pas encore chargée, on la charge
                            If refAssName.Name.StartsWith("Lordaren.", StringComparison.Ordinal) AndAlso Not lstAss.ContainsKey(refAssName.FullName) Then
                                ' Keys are full names, so two versions of one assembly are both
                                ' scanned. Assembly.Load throws if a referenced assembly cannot be
                                ' found.
                                lstAss.Add(refAssName.FullName, Assembly.Load(refAssName.FullName))
                            End If
                        Next
                    End If
                Next

                ' Récupération des types des bons de cotisations
                Dim bonCotType As Type = GetType(BonCotisation)
                Dim isValid As Boolean

                For Each ass In lstAss.Values
                    ' Catalogue toutes les classes publiques non abstraites sous-classe de BonCotisation
                    For Each t In ass.GetTypes()
                        ' Init
                        isValid = False
                        ' Doit être une sous-classe de Bon et scellée (sinon on pourrait instancier plusieurs fois le même bon...)
                        If t.IsSubClassOfType(bonCotType) And t.IsSealed Then
                            isValid = True
                        End If

                        ' Créer le descriptif et le type est valide
                        If isValid Then
                            ' A type that yields Nothing raises InvalidOperationException, and
                            ' none of the Catch clauses below handle it.
                            Dim objAsObj As Object = t.CreateInstance()
                            If objAsObj Is Nothing Then
                                Throw New InvalidOperationException("Le type <{0}> n'a pa pu être chargé en vue de la récupération des bons de cotisation.".ToFormatInvariant(t.FullName))
                            Else
                                ' Est-ce le bon type
                                Dim bon As BonCotisation = DirectCast(objAsObj, BonCotisation)

                                ' When two bons share a UniqueId, the first one met is kept and
                                ' the other is dropped without notice.
                                If bon IsNot Nothing AndAlso Not _DicAllBons.ContainsKey(bon.UniqueId) Then
                                    _DicAllBons.Add(bon.UniqueId, bon)
                                End If
                            End If
                        End If

                    Next
                Next

            Catch ex As ArgumentException
                ' Réinit de la liste
                _DicAllBons = New BonCotisationDictionary()
                ' The catalogue is left empty and stays empty until ReloadAllBons, because Finally
                ' still marks it as loaded.
                GallaTor.UI.Core.UserMessage.MessageException(ex)

            Catch ex As NotSupportedException
                ' Réinit de la liste
                _DicAllBons = New BonCotisationDictionary()
                GallaTor.UI.Core.UserMessage.MessageException(ex)

            Catch ex As System.Reflection.AmbiguousMatchException
                ' Réinit de la liste
                _DicAllBons = New BonCotisationDictionary()
                GallaTor.UI.Core.UserMessage.MessageException(ex)

            Finally
                _LoadedBons = True
            End Try
        End Sub

        ''' <summary>
        ''' The lookup key is the bon's UniqueId, the key of _DicAllBons. A Nothing argument makes
        ''' the dictionary throw ArgumentNullException.
        ''' </summary>
        Public Function BonExists(organismeUniqueId As String) As Boolean
            LoadAllBons()

            ' Vérification
            If _DicAllBons Is Nothing Then
                Throw New InvalidOperationException("Le dictionnaire des bons de cotisation n'est pas correctement initialisé.")
            End If

            Return _DicAllBons.ContainsKey(organismeUniqueId)
        End Function

        Public Function GetBon(organismeUniqueId As String) As BonCotisation
            LoadAllBons()

            ' Vérification
            If _DicAllBons Is Nothing Then
                Throw New InvalidOperationException("Le dictionnaire des bons de cotisation n'est pas correctement initialisé.")
            End If
            ' An unknown key gives Nothing rather than an exception.
            If Not _DicAllBons.ContainsKey(organismeUniqueId) Then
                Return Nothing
            End If

            ' Renvoi du bon
            Return _DicAllBons(organismeUniqueId)
        End Function

        Public Function BonExists(orga As InterServices.Objets.Organisme, an As Annee, espece As String, sousTypeCotis As String) As Boolean
            Return (GetBon(orga, an, espece, sousTypeCotis) IsNot Nothing)
        End Function

        ''' <summary>
        ''' Picks the bon of an organisme by exact espece and sub-type first, then by year.
        ''' </summary>
        Public Function GetBon(orga As InterServices.Objets.Organisme, an As Annee, espece As String, sousTypeCotis As String) As BonCotisation
            ' Vérification
            If orga Is Nothing Then
                Throw New ArgumentNullException("orga")
            End If
            If an Is Nothing Then
                Throw New ArgumentNullException("an")
            End If

            Dim bonList As BonCotisationCollection = GetBons(orga)
            If bonList Is Nothing OrElse bonList.Count = 0 Then
                Return Nothing
            End If

            ' On recherche par espece  / sous type cotis
            Dim lst As New List(Of BonCotisation)()
            For Each bon In bonList
                ' VB string "=" treats Nothing and "" as equal, so a Nothing espece or sub-type
                ' matches an empty one.
                If bon.Espece = espece And bon.SousTypeCotisation = sousTypeCotis Then
                    lst.Add(bon)
                End If
            Next

            ' Nombre de bon le récupère
            If lst.Count = 1 Then
                Return lst(0)
            End If

            ' On récupère celui qui correspond à la date
            Dim eorderedList = (From bon In lst Order By bon.MinimumAnnee)
            For Each bon In eorderedList
                If an >= bon.MinimumAnnee And an <= bon.MaximumAnnee Then
                    Return bon
                End If
            Next
            ' When no range holds the year, the one with the highest MinimumAnnee is returned,
            ' even for a year before every range. With 2005–2009 and 2010–2015, both 2018 and 2003
            ' give 2010–2015.
            Return eorderedList(eorderedList.Count - 1)
        End Function

        Public Function BonsExists(orga As InterServices.Objets.Organisme) As Boolean
            If orga Is Nothing Then
                Throw New ArgumentNullException("orga")
            End If

            LoadAllBons()

            ' Vérification
            If _DicAllBons Is Nothing Then
                Throw New InvalidOperationException("Le dictionnaire des bons de cotisation n'est pas correctement initialisé.")
            End If

            ' The per-organisme grouping is rebuilt from all bons on every call.
            Return _DicAllBons.ToOrganismeDictionary().ContainsKey(orga.IdOrganisme)
        End Function

        Public Function GetBons(orga As InterServices.Objets.Organisme) As BonCotisationCollection
            If orga Is Nothing Then
                Throw New ArgumentNullException("orga")
            End If

            LoadAllBons()

            ' Vérification
            If _DicAllBons Is Nothing Then
                Throw New InvalidOperationException("Le dictionnaire des bons de commande n'est pas correctement initialisé.")
            End If

            ' Rebuilt on every call, so each call returns a new collection.
            Dim dicOrga As BonsOrganismeDictionary = _DicAllBons.ToOrganismeDictionary()
            If Not dicOrga.ContainsKey(orga.IdOrganisme) Then
                ' No bon for the organisme gives Nothing, not an empty collection.
                Return Nothing
            End If

            Return dicOrga(orga.IdOrganisme)
        End Function

        ''' <summary>
        ''' Keyed by the bon's UniqueId.
        ''' </summary>
        Private NotInheritable Class BonCotisationDictionary
            Inherits Dictionary(Of String, BonCotisation)

            Public Sub New()
                Call MyBase.New()
            End Sub

            ''' <summary>
            ''' Renvoi le dictionnaire des bons par UniqueId d'organisme.
            ''' </summary>
            ''' <returns>Le dictionnaire des bons par UniqueId d'organisme.</returns>
            Public Function ToOrganismeDictionary() As BonsOrganismeDictionary
                Dim dic As New BonsOrganismeDictionary()

                For Each bon In Values
                    ' Calcul de l'index
                    Dim index = bon.Organisme.IdOrganisme
                    If Not dic.ContainsKey(index) Then
                        dic.Add(index, BonCotisationCollection.NewInstance())
                    End If

                    ' Ajout dans la collection
                    dic(index).Add(bon)
                Next

                Return dic
            End Function

        End Class

        Private NotInheritable Class BonsOrganismeDictionary
            Inherits Dictionary(Of String, BonCotisationCollection)

            Public Sub New()
                Call MyBase.New()
            End Sub
        End Class

    End Class
End Namespace
