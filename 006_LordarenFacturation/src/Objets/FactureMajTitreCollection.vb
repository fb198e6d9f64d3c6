' Holds FactureMajTitre entries for one billing request or one bordereau and persists their title
' changes as a batch. Loading delegates the query to the FactureCollection DataTable loaders and
' fills the collection from the rows. Saving walks each entry's SaveAction and keeps the affected
' TitreMuse objects in a shared dictionary, one per title label. It removes, re-dates or adds
' invoices on those titles, then saves the added, modified and deleted titles in one
' TitreMuseCollection.
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets
Imports GallaTor.FastSerializer
Imports Lordaren.InterServices.Data
Imports GallaTor.Extensions
Imports System.Runtime.Serialization
Imports System.Security

Namespace Objets
    <Serializable>
    Public NotInheritable Class FactureMajTitreCollection
        Inherits BaseUpdatableDataEntityCollection(Of FactureMajTitre)

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Each access builds a new InterServicesDataWorker rather than reusing one.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        Public Function SaveToDatabase() As Boolean
            Return InternalSaveTitres()
        End Function

        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Private Function InternalSaveTitres() As Boolean
            ' Keyed by complete title label; one TitreMuse per label is kept, so several invoices
            ' touching the same title all edit a single object, which is saved once.
            Dim dicTitres As New Dictionary(Of String, TitreMuse)
            Dim titres As TitreMuseCollection
            For Each fact As FactureMajTitre In MyBase.Items
                Dim action As ActionFactureTitreMuse = fact.SaveAction
                If action <> ActionFactureTitreMuse.RienFaire Then
                    ' The accounting used to look up titles comes from the billing request if
                    ' present, otherwise the bordereau, otherwise the invoice's organism.
                    Dim compta As Comptabilite = Nothing
                    If fact.HasDemandeFacturation Then
                        compta = fact.DemandeFacturation.Comptabilite
                    ElseIf fact.HasBordereau Then
                        compta = fact.Bordereau.Comptabilite
                    Else
                        compta = fact.Organisme.Comptabilite
                    End If
                    ' RemplacerTitreMuse enters both this block and the attach block below, so the
                    ' invoice is first removed from its old title, then added to the new one.
                    If action = ActionFactureTitreMuse.DetacherTitreMuse Or action = ActionFactureTitreMuse.RemplacerTitreMuse Then
                        ' The invoice is reloaded from the database so the old title is found by
                        ' the stored year and number, not by the edited local values.
                        Dim factOrig As Facture = Facture.Load(fact.IdFacture)
                        Dim idTitre As String = fact.PreviousIdTitre
                        Dim titreOrig As TitreMuse = TitreMuse.Load(compta, factOrig.AnneeTitre, factOrig.NumeroTitre)
                        ' The first instance loaded for a label wins; later loads for the same
                        ' label are discarded.
                        If Not dicTitres.ContainsKey(idTitre) Then
                            dicTitres.Add(idTitre, titreOrig)
                        End If
                        ' A label mapped to Nothing means the old title could not be loaded, and
                        ' the whole save stops before anything is written.
                        If dicTitres(idTitre) Is Nothing Then
                            Throw New InvalidOperationException("Impossible de charger le titre '{0}' qui devrait se voir retirer la facture n°{1} !".ToFormatInvariant(idTitre, fact.IdFacture))
                        End If
                        dicTitres(idTitre).RetirerFacture(fact)
                    End If
                    ' Year and number are unchanged in this case, so only the title's date is
                    ' updated.
                    If action = ActionFactureTitreMuse.ModifierTitreMuse Then
                        Dim factModif As Facture = Facture.Load(fact.IdFacture)
                        Dim idTitreModif As String = fact.PreviousIdTitre
                        Dim titreModif As TitreMuse = TitreMuse.Load(compta, factModif.AnneeTitre, factModif.NumeroTitre)
                        If Not dicTitres.ContainsKey(idTitreModif) Then
                            dicTitres.Add(idTitreModif, titreModif)
                        End If
                        If dicTitres(idTitreModif) Is Nothing Then
                            Throw New InvalidOperationException("Impossible de charger le titre '{0}' qui devrait être modifié !".ToFormatInvariant(idTitreModif))
                        End If
                        dicTitres(idTitreModif).DateTitre = fact.DateTitre
                    End If
                    If action = ActionFactureTitreMuse.RattacherTitreMuse Or action = ActionFactureTitreMuse.RemplacerTitreMuse Then
                        ' Looks up the target title by the edited year and number in the chosen
                        ' accounting.
                        Dim titreNew As TitreMuse = TitreMuse.Load(compta, fact.AnneeTitre, fact.NumeroTitre)
                        If Not dicTitres.ContainsKey(fact.NewIdTitre) Then
                            dicTitres.Add(fact.NewIdTitre, titreNew)
                        End If
                        ' No existing title: a new TitreMuse is built around this invoice and
                        ' replaces the Nothing entry, so a second invoice with the same new label
                        ' is added to it instead of creating another.
                        If dicTitres(fact.NewIdTitre) Is Nothing Then
                            Dim titreCree As New TitreMuse(compta, fact, fact.DateTitre, fact.NumeroTitre)
                            dicTitres(fact.NewIdTitre) = titreCree
                        Else
                            dicTitres(fact.NewIdTitre).AjouterFacture(fact)
                        End If
                    End If
                End If
            Next
            ' Titles are queued as added first, then modified, then deleted; a title in any other
            ' DataState is left out of the save.
            titres = TitreMuseCollection.NewInstance()
            For Each titre As TitreMuse In dicTitres.Values
                If titre.DataState = DataState.Added Then
                    titres.Add(titre)
                End If
            Next
            For Each titre As TitreMuse In dicTitres.Values
                If titre.DataState = DataState.Modified Then
                    titres.Add(titre)
                End If
            Next
            For Each titre As TitreMuse In dicTitres.Values
                If titre.DataState = DataState.Deleted Then
                    titres.Add(titre)
                End If
            Next
            ' The overall result is the TitreMuseCollection save result; with no changes that
            ' collection is empty.
            Return titres.SaveToDatabase()
        End Function

        Public Shared Function NewInstance() As FactureMajTitreCollection
            Return New FactureMajTitreCollection()
        End Function

        ''' <summary>
        ''' Builds an empty collection and fills it from the given query result.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of FactureMajTitre)) As FactureMajTitreCollection
            Dim coll As FactureMajTitreCollection = NewInstance()
            coll.InitializeCollection(queryResult)
            Return coll
        End Function

        Public Shared Function Load(demFact As DemandeFacturation) As FactureMajTitreCollection
            Return LoadDemFact(demFact, Nothing)
        End Function

        Public Shared Function Load(demFact As DemandeFacturation, handler As EventHandler(Of DataProcessingEventArgs)) As FactureMajTitreCollection
            Return LoadDemFact(demFact, handler)
        End Function

        Public Shared Function Load(bord As Bordereau) As FactureMajTitreCollection
            Return LoadBord(bord, Nothing)
        End Function

        Public Shared Function Load(bord As Bordereau, handler As EventHandler(Of DataProcessingEventArgs)) As FactureMajTitreCollection
            Return LoadBord(bord, handler)
        End Function

        ''' <summary>
        ''' A null request throws ArgumentNullException, an id of zero or less returns Nothing
        ''' without querying, and a Nothing DataTable from FactureCollection.LoadDemFactDataTable
        ''' also returns Nothing. The handler is passed to ConnectDataProcessingEvents before the
        ''' query and to DisconnectDataProcessingEvents after it.
        ''' </summary>
        Private Shared Function LoadDemFact(demFact As DemandeFacturation, handler As EventHandler(Of DataProcessingEventArgs)) As FactureMajTitreCollection
            If demFact Is Nothing Then
                Throw New ArgumentNullException("demFact")
            End If
            Dim result As FactureMajTitreCollection
            If demFact.IdDemandeFacturation <= 0 Then
                result = Nothing
            Else
                Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
                Dim coll As FactureMajTitreCollection = NewInstance()
                ConnectDataProcessingEvents(coll, worker, handler)
                Dim dt As DataTable = FactureCollection.LoadDemFactDataTable(worker, demFact, handler)
                If dt Is Nothing Then
                    coll = Nothing
                Else
                    coll.Fill(True, False, dt)
                End If
                DisconnectDataProcessingEvents(coll, worker, handler)
                result = coll
            End If
            Return result
        End Function

        ''' <summary>
        ''' Same flow as LoadDemFact for a bordereau, with rows from
        ''' FactureCollection.LoadBordDataTable.
        ''' </summary>
        Private Shared Function LoadBord(bord As Bordereau, handler As EventHandler(Of DataProcessingEventArgs)) As FactureMajTitreCollection
            If bord Is Nothing Then
                Throw New ArgumentNullException("bord")
            End If
            Dim result As FactureMajTitreCollection
            If bord.IdBordereau <= 0 Then
                result = Nothing
            Else
                Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
                Dim coll As FactureMajTitreCollection = NewInstance()
                ConnectDataProcessingEvents(coll, worker, handler)
                Dim dt As DataTable = FactureCollection.LoadBordDataTable(worker, bord, handler)
                If dt Is Nothing Then
                    coll = Nothing
                Else
                    coll.Fill(True, False, dt)
                End If
                DisconnectDataProcessingEvents(coll, worker, handler)
                result = coll
            End If
            Return result
        End Function
    End Class
End Namespace
