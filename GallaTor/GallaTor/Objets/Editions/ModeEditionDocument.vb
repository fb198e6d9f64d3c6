Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' How a document is printed: a first edition, a reprint (duplicate, from the history), a mass or
    ''' single run, and the variants of each publipostage. The documents read it to choose what they
    ''' write.
    ''' </summary>
    Public Enum ModeEditionDocument As Integer
        Edition = 0
        Reedition
        Duplicata
        DuplicataRestreint
        Historique
        DocumentHistorique
        EditionHistorique
        ReEditerEditionHisto
        ReEditerPrecEditionHisto
        RepriseParModificationHisto
        ReEditionEnteteOriginal
        ReEditionEnteteAjuste
        ReInitialiserTagDocumentEdite
        Reimprimee
        Edition1
        Edition2
        Reedition1
        Reedition2
        EditionMasse
        EditionHasard
        EditionLettreDuJour
        EditionThermoDemande
        Editer_fichier
        Relance
        RelanceMasse
        Masse
        Unique
        Normal
        Restreint
        Interactif
        ErreurImprimante
        Archive
        Archivage
        Annulation
        Brouillard
        Consultation
        Visualisation
        Preview
        MiseEnPage
        Export
        ImprimeLot
        NouvelleEdition
        NouvellesImpressions
        DocumentsVides
        MiseEnPlaceParSuppressionDocuments
        Existant
        Modifie
        Suppression
        Verification
        Recapitulatif
        Reference
        Titre
        NRPA
        Modele
        Modele2
        ModeleDocLibre
        Virgin
    End Enum

End Namespace
