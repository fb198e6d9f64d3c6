Imports Lordaren.Facturation.Data
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.ErrorManaging
Imports Lordaren.InterServices.Objets
Imports GallaTor.Logging
Namespace Process.Extractions
    ''' <summary>
    ''' EstFacturationSpeciale comes from IBaseCommandeExtractor and the events from
    ''' IDataProcesssingEvents.
    ''' </summary>
    Public Interface ICommandeExtractor
        Inherits IDataProcesssingEvents
        Inherits IBaseCommandeExtractor
        ''' <summary>
        ''' Data is typed as Object, so consumers must cast it to the concrete source.
        ''' </summary>
        ReadOnly Property Data As Object
        ReadOnly Property NombreTotal As Integer
        ReadOnly Property NombreSelectionne As Integer
        'Determine si on a saisi la catégorie animale ou le calendrier prest en cours.
        ReadOnly Property UseCategorieCheptelPanel As Boolean
        'Determine si les erreurs, s'il y en a, s'affichent sous le grid de sélection ou non.
        ReadOnly Property ShowErrorsPanel As Boolean
        ''' <summary>
        ''' TypePeriodeFacturation values match fixed stored codes, so they must never be
        ''' renumbered.
        ''' </summary>
        ReadOnly Property PeriodeFacturation As TypePeriodeFacturation
        ReadOnly Property Prestation As Prestation
        ReadOnly Property Organisme As Organisme
        ReadOnly Property Annees As AnneeCollection
        ''' <summary>
        ''' The four adh flags are independent switches for Hcp, Cpl, Cpv and Cplv; the same year
        ''' and periode pair recurs in GenerateCommandes and FieldsInfo.
        ''' </summary>
        Sub Rechercher(an As Annee, periode As String, departement As Departement, nbMax As Integer, adhHcp As Boolean, adhCpl As Boolean, adhCpv As Boolean, adhCplv As Boolean)
        'Une fois recherché, qu'on a sélectionné manuellement ou automatiquement, on génère les commandes à enregistrer
        Sub GenerateCommandes(an As Annee, periode As String)
        ''' <summary>
        ''' Sélectionne tous les éléments de la liste.
        ''' </summary>
        Sub SelectAll()
        ''' <summary>
        ''' Déselectionne tous les éléments de la liste.
        ''' </summary>
        Sub SelectNone()
        Sub ClearData()
        Function FieldsInfo(an As Annee, periode As String) As DataFieldInfoCollection
    End Interface
End Namespace
