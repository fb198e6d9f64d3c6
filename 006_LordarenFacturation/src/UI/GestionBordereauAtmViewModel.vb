' Holds the list of ATM bordereaux for one organisme and exercice. Setting either parameter
' reloads the list through LoadBordereaux. That method clears Current, loads from the database
' with HandleDataProcessingEvents as the progress callback, reorders the result and triggers the
' count. The overridden hooks turn the base model's query, load and count notifications into
' status-bar messages.
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets
Imports Lordaren.Core

Namespace UI

    Public NotInheritable Class GestionBordereauAtmViewModel
        Inherits BaseUIModel

#Region " Constructeurs "
        Public Sub New()
            ' Rien de particulier
        End Sub
#End Region

#Region " Propriétés "
        Private _Organisme As Organisme
        Private _Exercice As Annee
        Private _Bordereaux As BordereauAtmCollection
        Private _Current As BordereauAtm


        ''' <summary>
        ''' Organisme des bordereaux ATM en cours
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Organisme() As Organisme
            Get
                Return _Organisme
            End Get
            Set(value As Organisme)
                _Organisme = value
                LoadBordereaux()
            End Set
        End Property

        ''' <summary>
        ''' Exercice des bordereaux ATM en cours
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Exercice() As Annee
            Get
                Return _Exercice
            End Get
            Set(value As Annee)
                _Exercice = value
                LoadBordereaux()
            End Set
        End Property

        ''' <summary>
        ''' Les bordereaux ATM
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Bordereaux() As BordereauAtmCollection
            Get
                Return _Bordereaux
            End Get
        End Property

        ''' <summary>
        ''' Cleared by ResetCurrent at the start of every LoadBordereaux call, including the calls
        ''' from the parameter setters.
        ''' </summary>
        Public ReadOnly Property Current As BordereauAtm
            Get
                Return _Current
            End Get
        End Property

#End Region

#Region " Methodes "

        Public Sub ResetCurrent()
            _Current = Nothing
        End Sub

        Public Sub LoadBordereaux()

            ' Reset de l'élément courant
            ResetCurrent()

            ' If a parameter is missing, the method stops after clearing Current, so Bordereaux
            ' keeps whatever list was loaded before.
            If _Exercice Is Nothing OrElse _Organisme Is Nothing Then
                Return
            End If

            ' The Changing and Changed notifications surround the replacement so that bound views
            ' pick up the new collection.
            OnPropertyChanging("Bordereaux")

            _Bordereaux = BordereauAtmCollection.Load(_Exercice, _Organisme, AddressOf HandleDataProcessingEvents)
            ' A Nothing result becomes an empty collection, so Bordereaux is never Nothing after a
            ' load. Otherwise the items are put into a new collection in descending
            ' LibelleNumeroOrdre order.
            _Bordereaux = If(_Bordereaux IsNot Nothing, BordereauAtmCollection.NewInstance(_Bordereaux.OrderByDescending(Function(bord) bord.LibelleNumeroOrdre)), BordereauAtmCollection.NewInstance())
            CompteElements()

            OnPropertyChanged("Bordereaux")

        End Sub

        Protected Overrides Sub OnUICompteElements(e As System.EventArgs)
            MyBase.OnUICompteElements(e)

            ' Until the first load with both parameters set, the collection is Nothing and is
            ' shown as a count of 0.
            If _Bordereaux Is Nothing Then
                StatusSetInfo(FormIcons.Information, "Nb bordereaux ATM : 0")
                Return
            End If

            StatusSetInfo(FormIcons.Information, "Nb bordereaux ATM : {0}", _Bordereaux.Count)

        End Sub
        ''' <summary>
        ''' The base handler runs first, then the status text for the search phase replaces the
        ''' previous one.
        ''' </summary>
        Protected Overrides Sub OnBeginExecQuery(e As BeginExecQueryEventArgs)
            MyBase.OnBeginExecQuery(e)
            StatusSetInfo(FormIcons.Loupe, "Recherche des bordereaux ATM ...")
        End Sub
        ''' <summary>
        ''' Shown during the load phase that follows the query, replacing the search message.
        ''' </summary>
        Protected Overrides Sub OnBeginLoadData(e As BeginLoadDataEventArgs)
            MyBase.OnBeginLoadData(e)

            StatusSetInfo(FormIcons.Import, "Chargement des bordereaux ATM ...")
        End Sub

#End Region

    End Class

End Namespace
