Namespace Objets
    ''' <summary>
    ''' NonDefini is the implicit 0, the value of an unset field.
    ''' </summary>
    Public Enum TypeBilanCvo
        NonDefini
        Facture
        Bordereau
        BordereauAtm
        BordereauAtmDetail
        BordereauTransfertDetteAtm
        Cotisation
    End Enum
    'Type INIT
    Public Enum TypeInitSepa
        NonDefini
        ReprisePrelNational
        MandatSepa
        ' Mandates taken over from the national direct debits (reference "++...") and new ones.
        Constituee = ReprisePrelNational
        EnCours = MandatSepa
    End Enum
    'Mode de facturation : Prorata cheptel Bovins ou forfaitaire
    Public Enum ModeFacturation
        NonDefini
        ProrataBovins
        Forfait
    End Enum
    'Périodes de facturation.
    'ATTENTION ! Ces valeurs correspondent aux UAL de facturation définie dans MATRICULE.ParamFact !!!
    Public Enum TypePeriodeFacturation
        ''' <summary>
        ''' ToutesPeriodes is 9, not 3; keep the gap because the values match stored codes.
        ''' </summary>
        NoPeriode = 0
        Mensuel = 1
        Bimensuel = 2
        ToutesPeriodes = 9
    End Enum
    'Type de chaine choisi du retour de la fonction GetEditionFacture
    Public Enum TypeChaineArticle
        ''' <summary>
        ''' Non défini
        ''' </summary>
        NonDefini
        ''' <summary>
        ''' Chaine retournant la quantité, le libellé de l'article unitaire et les totaux avec tva 
        ''' </summary>
        QuantiteLibellePrixTotauxAvecTva
        ''' <summary>
        ''' Chaine retournant la quantité, le libellé de l'article unitaire et les totaux sans tva
        ''' </summary>
        QuantiteLibellePrixTotauxSansTva
    End Enum
    ''' <summary>
    ''' Values start at 1, so a zero field is neither Ajouter nor Retirer.
    ''' </summary>
    Public Enum SensMvtDocCirc
        Ajouter = 1
        Retirer = 2
    End Enum
    ''' <summary>
    ''' Also starts at 1; 0 matches no source.
    ''' </summary>
    Public Enum SourceMvtDocCirc
        TableMvtDocCirc = 1
        Commande = 2
    End Enum
End Namespace
