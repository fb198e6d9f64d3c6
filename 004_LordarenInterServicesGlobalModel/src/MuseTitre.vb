''' <summary>
''' Holds the application's own fields first, then the uppercase fields that keep the accounting
''' system's column names as they stand. Nothing in this class keeps the two groups in step.
''' </summary>
Public Class MuseTitre

  Public Property IdMuseTitre As Integer
  Public Property CodeComptabilite As String
  Public Property TypeFacture As String
  ''' <summary>
  ''' Exercice is a String here, while EXERCI is a Short. Copying between them needs an explicit
  ''' conversion, and Short tops out at 32767.
  ''' </summary>
  Public Property Exercice As String
  Public Property NumTitre As Integer
  Public Property DateTitre As Date

  Public Property TotalHT As Decimal
  Public Property TotalTtc As Decimal
  ''' <summary>
  ''' A Decimal starts at 0, so a record whose amounts were never filled reads as nothing left to
  ''' pay.
  ''' </summary>
  Public Property ResteAPayer As Decimal

  Public Property NiveauRelance As String
  ''' <summary>
  ''' Date is a value type and cannot be Nothing. An unset date stays at Date.MinValue (1 January
  ''' 0001), so callers must test for that instead of Nothing.
  ''' </summary>
  Public Property DateDerniereRelance As Date
  ''' <summary>
  ''' Byte holds only 0 to 255. Converting a wider integer outside that range with CByte raises an
  ''' OverflowException.
  ''' </summary>
  Public Property IndicateurSynchroMuse As Byte
  Public Property DiffMontantMuse As Decimal
  Public Property TitreRecent As Boolean
  Public Property PaiementValideService As Boolean
  Public Property DateMaj As Date

  Public Property COETAB As String  'Code établissement : code à 3 lettres
  Public Property COCOMP As String  'Code comptabilité
  Public Property TYLIQU As String  'Type de fact. ou tit.
  Public Property EXERCI As Short  'Exercice : 0000
  Public Property JOLIQU As String  'Code journal
  Public Property NULIQU As Integer  'Numéro titre
  Public Property NUBORD As String  'Numéro de bordereau
  Public Property DASAIS As Date  'Date de saisie
  Public Property NUPRMA As Integer  'Numéro de prélèv. automatique
  Public Property NUMAND As Integer  'Numéro de mandat
  Public Property REMAND As Integer  'Rang du mandat
  Public Property COBILA As String  'Bilan / IAS
  Public Property NATIER As String  'Nature tiers
  Public Property COTIER As String  'Code tiers
  Public Property ANREMA As Short
  Public Property TYMARC As String
  Public Property NUMARC As Integer
  Public Property NUFACT As String  'Numéro de facture
  Public Property DAFACT As Date  'Date de facture
  ''' <summary>
  ''' MONTTC is stored separately from TotalTtc, and this class never checks one against the other.
  ''' </summary>
  Public Property MONTTC As Decimal  'Montant total TTC
  Public Property CODEVI As String  'Numéro de dossier (pour mise en pension)
  Public Property TACHAN As Decimal  'Taux de change
  Public Property MOTTEU As Decimal  'Montant total en monnaie étrangère
  Public Property DAECHE As Date  'Date d'échéance
  Public Property ZOUTI1 As String
  Public Property ZOUTI2 As String
  Public Property ZOUTI3 As String
  Public Property STLIQU As String  'Statut titre ou facture
  Public Property AVANCE As String  'Avance sur travaux O/N
  Public Property DENULI As Short  'Dernier ligne
  Public Property NOLIGN As Short  'Compteur de ligne
  Public Property MOHTLI As Decimal  'Montant HT de la ligne
  Public Property MOTTLI As Decimal  'Montant TTC de la ligne
  Public Property MORETE As Decimal  'Montant de la retenue
  Public Property ZOCOCH As String  'Code Chambre d'Agriculture
  Public Property CLLIQU As String  'Classe comptable
  Public Property TYCOMM As String  'Code type d'activité
  Public Property NUCOMM As Integer  'H du lieu ou encore numéro de commande (sauf dans le cas d'un CVAR 251, H du lieu)
  Public Property REOPRE As String  'Numéro de REOP ou précision client
  Public Property NUTIPA As Short  'N° type de paiement ou tiers payeur (type)
  Public Property TYTIRE As String  'Type de tiers
  Public Property ARFACT As Date  'Moi de facturation
  Public Property COBUDG As String  'Code budgétaire
  Public Property NUPIVE As Integer  'Numéro de PV de réun. à l'émission
  Public Property COREPA As String  'Code réparti.LOLF/adm.financ.
  Public Property DESTIN As String  'Type d'arrêté
  Public Property LIBEL1 As String  'Référence paiement
  Public Property LIBEL2 As String
  Public Property LIBEL3 As String
  Public Property LIBEL4 As String
  Public Property LIBEL5 As String
  Public Property CHPAPR As Byte  'Chapitre a -- ape ou budgétaire
  Public Property COCOEX As String  'Code convention externe
  Public Property PIREEX As Byte  'Numéro pièce convention externe
  Public Property PODEST As Byte  'Mode de règlement
  Public Property PRINTE As Byte  'Numéro de prestation interne
  Public Property DASEFA As Date  'Date prise en sous engagement
  Public Property OBSERV As String  'Rappel libellé comptable à la création
  Public Property DELAI1 As Short  'Délai d'attente (distinct de la Date d'échéance)
  Public Property LIINMO As Byte  'O/N les lignes du titre sont inclues ds un mandat
  Public Property NUMAIM As Integer  'N° d'immo
  Public Property LIVIRE As String  'O/N pas de virement
  Public Property NUCHEP As String  'Chèque perdu
End Class
