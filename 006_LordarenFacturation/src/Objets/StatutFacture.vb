Imports GallaTor.Extensions

Namespace Objets

    ''' <summary>
    ''' Raccourcis pour les connaissances métier des différents statuts Cegid possibles.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class StatutFacture

#Region " Champs privés "

        ''' <summary>
        ''' Etat métier de la facture.
        ''' </summary>
        Private _EtatFacture As EtatFacture
        ''' <summary>
        ''' Indicateur de facture impayée.
        ''' </summary>
        Private _EstImpaye As Boolean
        ''' <summary>
        ''' Libellé court lié au statut.
        ''' </summary>
        Private _LibStatutCourt As String
        ''' <summary>
        ''' Libellé long du statut.
        ''' </summary>
        Private _LibStatutLong As String
        ''' <summary>
        ''' Code Cegid du statut.
        ''' </summary>
        Private _CodeStatut As String

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur par défaut.
        ''' </summary>
        ''' <param name="statut">Code Cegid du statut de la facture.</param>
        ''' <param name="estHorsLimite">TRUE si hors limite et dans un état qui permettrait sinon de faire partir le statut hors limite à Balance.</param>
        ''' <exception cref="System.InvalidOperationException">Facture dans un statut non pris en charge.</exception>
        Public Sub New(ByVal statut As String, ByVal estHorsLimite As Boolean)
            MyBase.New()
            ' Throws InvalidOperationException for any status Initialize does not handle.
            Initialize(statut, estHorsLimite)
            Return
        End Sub

        ''' <summary>
        ''' Initialisation de l'objet
        ''' </summary>
        ''' <param name="statut">Code Cegid du statut de la facture.</param>
        ''' <param name="estHorsLimite">TRUE si hors limite et dans un état qui permettrait sinon de faire partir le statut hors limite à Balance.</param>
        Private Sub Initialize(ByVal statut As String, ByVal estHorsLimite As Boolean)
            ' Initialize is only called from the constructor and every property is read-only, so
            ' the fields never change after construction.
            Me._CodeStatut = statut
            ' Any code not listed, including Nothing or an empty string, falls to Case Else and
            ' makes the constructor throw. No instance ever exists for an unknown status.
            Select Case statut
                Case "AN" ' Facture au statut annulé.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Annule
                Case "AC" ' Facture au statut de crédit annulé.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Annule
                Case "AT" ' Facture soldée par avoir.
                    ' estHorsLimite only matters for AT, PP, TI and TP. For example, ("PP", True)
                    ' gives EstImpaye True and PartiellementPayeHorsLimite, while ("PP", False)
                    ' gives False and PartiellementPaye. Every other code ignores the flag.
                    Me._EstImpaye = estHorsLimite
                    Me._EtatFacture = If(estHorsLimite, EtatFacture.PartiellementPayeHorsLimite, EtatFacture.PartiellementPaye)
                Case "CJ" ' Facture au statut de crédit dans l'échéancier non payé et en retard.
                    Me._EstImpaye = True
                    Me._EtatFacture = EtatFacture.Impaye
                Case "CX" ' Facture au statut de crédit dans l'échéancier non payé et pas en retard.
                    Me._EstImpaye = True
                    Me._EtatFacture = EtatFacture.Impaye
                Case "DP" ' Facture au statut partiellement payé.
                    ' DP and PA map to Paye rather than PartiellementPaye, and they are never
                    ' flagged unpaid.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Paye
                Case "DT" ' Facture soldée par transfert.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.TransfertDette
                Case "AF" ' Facture a annuler.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Attente
                Case "AA" ' Facture annuler a renvoyer.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Attente
                Case "XA" ' Facture annuler par avoir a renvoyer.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Transmis
                Case "AO" ' Facture a renvoyer.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Attente
                Case "XO" ' Facture a avoir a renvoyer.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Transmis
                ' ND is the only code mapped to NonDefini.
                Case "ND" ' Facture en mode Standard.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.NonDefini
                Case "NV" ' Facture a renvoyer (sans distinction avoir ou non).
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Attente
                Case "PA" ' Facture au statut partiellement payé après passage AVOIR.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Paye
                Case "PG" ' Facture payée à 0€.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Gratuit
                Case "PJ" ' Facture au statut partiellement payé dont au moins un échéance est en retard.
                    Me._EstImpaye = True
                    Me._EtatFacture = EtatFacture.Impaye
                Case "PP" ' Facture au statut partiellement payé dont toutes les échéances ne sont pas en retard.
                    Me._EstImpaye = estHorsLimite
                    Me._EtatFacture = If(estHorsLimite, EtatFacture.PartiellementPayeHorsLimite, EtatFacture.PartiellementPaye)
                Case "PR" ' Facture au statut partiellement payé après REJET.
                    Me._EstImpaye = True
                    Me._EtatFacture = EtatFacture.Impaye
                Case "PT" ' Facture au statut partiellement payé après transfert.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Attente
                Case "PX" ' Facture au statut partiellement payé après REJET CREDIT.
                    Me._EstImpaye = True
                    Me._EtatFacture = EtatFacture.Impaye
                Case "TI" ' Facture soldée non payée dont au moins une échéance est en retard.
                    Me._EstImpaye = estHorsLimite
                    Me._EtatFacture = If(estHorsLimite, EtatFacture.PartiellementPayeHorsLimite, EtatFacture.PartiellementPaye)
                Case "TP" ' Facture soldée partiellement non payée dont pas d'échéance en retard.
                    Me._EstImpaye = estHorsLimite
                    Me._EtatFacture = If(estHorsLimite, EtatFacture.PartiellementPayeHorsLimite, EtatFacture.PartiellementPaye)
                Case "TL" ' Facture soldée partiellement non payée.
                    Me._EstImpaye = True
                    Me._EtatFacture = EtatFacture.Impaye
                Case "TR" ' Facture partiellement payée et contenue dans un échéancier bloqué
                    Me._EstImpaye = True
                    Me._EtatFacture = EtatFacture.Impaye
                Case "VA" ' Facture soldée par virement/avoir.
                    Me._EstImpaye = False
                    Me._EtatFacture = EtatFacture.Paye
                Case Else
                    ' The message carries the rejected code so the source record can be traced.
                    Throw New InvalidOperationException(("Le statut <{0}> n'est pas pris en charge par l'objet <StatutFacture>").ToFormatInvariant(statut))
            End Select
            ' Chargement des libellés associés.
            If (Not String.IsNullOrEmpty(Me.CodeStatut)) Then
                Dim courtDict As DictionarySpecialized.StatutCourtDictionary = DictionarySpecialized.StatutCourtDictionary.NewInstance
                Dim longDict As DictionarySpecialized.StatutLongDictionary = DictionarySpecialized.StatutLongDictionary.NewInstance
                Me._LibStatutCourt = courtDict.Item(Me.CodeStatut).LibRef
                Me._LibStatutLong = longDict.Item(Me.CodeStatut).LibRef
            Else
                Me._LibStatutCourt = String.Empty
                Me._LibStatutLong = String.Empty
            End If
            Return
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Code Cegid du statut de la facture.
        ''' </summary>
        Public ReadOnly Property CodeStatut() As String
            Get
                Return _CodeStatut
            End Get
        End Property

        ''' <summary>
        ''' Etat métier de la facture.
        ''' </summary>
        Public ReadOnly Property Etat() As EtatFacture
            Get
                Return _EtatFacture
            End Get

        End Property

        ''' <summary>
        ''' Indicateur de facture impayée.
        ''' </summary>
        Public ReadOnly Property EstImpaye() As Boolean
            Get
                Return _EstImpaye
            End Get
        End Property

        ''' <summary>
        ''' Libellé court lié au statut.
        ''' </summary>
        Public ReadOnly Property LibelleStatutCourt() As String
            Get
                Return _LibStatutCourt
            End Get
        End Property

        ''' <summary>
        ''' Libellé long lié au statut.
        ''' </summary>
        Public ReadOnly Property LibelleStatutLong() As String
            Get
                Return _LibStatutLong
            End Get
        End Property

#End Region

    End Class

End Namespace
