Imports System
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions

Namespace Objets.ModeleCommande
''' <summary>
''' One dated order form. Derived classes add behaviour by overriding ValidateCommande and
''' InternalMajArticleSpecifique and by raising the two events.
''' </summary>
Public Class BonCommande

#Region "  Propriétés / Evènements  "

    ''' <summary>Evènement permettant de signifier que la valeur d'un article doit être mise à jour</summary>
    ''' <remarks>Devra être traité par l'objet fille de cette classe lors de l'instanciation de cet objet</remarks>
    Public Event RequireArticleMaj As EventHandler(Of CdeArticleEventArgs)
    ''' <summary>
    ''' Derived classes raise the event through this method and can override it to act before or
    ''' after the handlers run.
    ''' </summary>
    Protected Overridable Sub OnRequireArticleMaj(e As CdeArticleEventArgs)
        RaiseEvent RequireArticleMaj(Me, e)
    End Sub

    ''' <summary>Evènement permettant de demander à signifier que des articles doivent être mis à jour dans leur globalité</summary>
    ''' <remarks>Devra être traité par l'objet fille de cette classe lors de l'instanciation de cet objet</remarks>
    Public Event RequireGlobalMaj As EventHandler(Of System.EventArgs)
    Protected Overridable Sub OnRequireGlobalMaj(e As System.EventArgs)
        RaiseEvent RequireGlobalMaj(Me, e)
    End Sub

	''' <summary>Récupère l'objet Prestation</summary>
	Public ReadOnly Property Prestation() As Prestation
		Get
			Return Me._Prestation
		End Get
	End Property
    Private _Prestation As Prestation


    ''' <summary>Récupère (sous la forme d'un objet CategoriePrestation) la catégorie de la prestation</summary>
    Public ReadOnly Property CategoriePrestation() As CategoriePrestation
        Get
            Return Me._Prestation.Categorie
        End Get
    End Property

    ''' <summary>Renvoi l'identifiant de la prestation</summary>
    Public ReadOnly Property IdPrestation() As Integer
        Get
            Return Me._Prestation.IdPrestation
        End Get
    End Property

    ''' <summary>Renvoi la description de la prestation</summary>
    Public ReadOnly Property LibellePrestation() As String
        Get
            Return Me._Prestation.LibellePrestation
        End Get
    End Property

    ''' <summary>Récupère l'organisme associé à la prestation associée à ce bon de commande</summary>
    Public ReadOnly Property Organisme() As Global.Lordaren.InterServices.Objets.Organisme
        Get
            Return Me._Prestation.Organisme
        End Get
    End Property

    ''' <summary>Récupère l'object Annee auquel s'applique ce bon de commande</summary>
	Public ReadOnly Property Annee() As GallaTor.Objets.References.Annee
		Get
			Return Me._Annee
		End Get
	End Property
    Private _Annee As GallaTor.Objets.References.Annee


    ''' <summary>Borne inférieur de la période d'application de ce bon de commande</summary>
    Public ReadOnly Property MinDate() As DateTime
        Get
            Return Me._MinDate
        End Get
    End Property
    Private _MinDate As DateTime

    ''' <summary>Borne supérieur de la période d'application de ce bon de commande</summary>
    Public ReadOnly Property MaxDate() As DateTime
        Get
            Return Me._MaxDate
        End Get
    End Property
    Private _MaxDate As DateTime

    ''' <summary>Renvoi une valeur indiquant que ce bon de commande est à associé à un fabricant</summary>
	Public ReadOnly Property AvecFabricant() As Boolean
		Get
			' An empty or missing fabricant attribute means the form has no manufacturer.
			Return Not String.IsNullOrEmpty(Me._CodeFabricant)
		End Get
	End Property
    
    ''' <summary>Renvoi le code fabricant associé à ce bon de commande</summary>
    Public ReadOnly Property Fabricant() As String
		Get
			Return Me._CodeFabricant
		End Get
	End Property
	Private _CodeFabricant As String


    ''' <summary>Renvoi le type de période de facturation liée à ce bon de commande</summary>
    Public ReadOnly Property TypePeriode() As TypePeriodeFacturation
        Get
            Return Me._TypePeriode
        End Get
    End Property
    Private _TypePeriode As TypePeriodeFacturation

	''' <summary>Renvoi l'ordre associé à ce bon de commande</summary>
	Public ReadOnly Property Ordre() As Integer
		Get
			Return Me._Ordre
		End Get
	End Property
	Private _Ordre As Integer


    ''' <summary>Renvoi si le bon de commande courant possède une date de réalisation</summary>
    Public ReadOnly Property AvecDateRealisation() As Boolean
        Get
            Return Me._AvecDateRealisation
        End Get
    End Property
    Private _AvecDateRealisation As Boolean


	''' <summary>Renvoi le type de factureDefaut</summary>
	Public ReadOnly Property TypeFactureDefaut() As String
		Get
			Return Me._TypeFactureDefaut
		End Get
	End Property
	Private _TypeFactureDefaut As String


    ''' <summary>Renvoi une valeur indiquant que ce bon est lié aussi au secteur CL</summary>
    Public ReadOnly Property AvecSecteurCL() As Boolean
        Get
            Return Me._AvecSecteurCL
        End Get
    End Property
    Private _AvecSecteurCL As Boolean


    ''' <summary>Renvoi les types de facture, au sein de ce bon de commande, autorisés</summary>
	Public ReadOnly Property AllowedTypeFacture() As String
		Get
			Return Me._AllowedTypeFacture
		End Get
	End Property
	Private _AllowedTypeFacture As String


    ''' <summary>Renvoi une valeur indiquant si ce bon de commande est composé d'un traitement de remise exceptionnelle</summary>
    Public ReadOnly Property AvecRemiseExceptionnelle As Boolean
        Get
            Return Me._AvecRemiseExceptionnelle
        End Get
    End Property
    Private _AvecRemiseExceptionnelle As Boolean


    ''' <summary>Renvoi le nom de l'onglet associé à ce bon de commande</summary>
    Public ReadOnly Property Titre() As String
        Get
            Return Me._Titre
        End Get
    End Property
    Private _Titre As String

    ''' <summary>Renvoi l'identifiant unique de la ressource xml associé à ce bon de commande</summary>
    Public ReadOnly Property UniqueId As String
        Get
            Return Me._UniqueId
        End Get
    End Property
    Private _UniqueId As String

    ''' <summary>Renvoi l'identifiant unique de la ressource xml associé à ce bon de commande pour l'organisme actif</summary>
    Public ReadOnly Property OrganismeUniqueId As String
        Get
            ' For example, organisation "ABC" and uid "bon1" give "ABC*bon1". The same uid can be
            ' reused by several organisations and still produce distinct keys.
            Return Me._Prestation.CodeOrganisme & "*" & Me._UniqueId
        End Get
    End Property

    ''' <summary>Renvoi la collection de groupe associé à ce bon de commande</summary>
	Public ReadOnly Property Groupes() As BonGroupeArticleDictionary
		Get
			Return Me._Groupes
		End Get
	End Property
	Private ReadOnly _Groupes As New BonGroupeArticleDictionary

#End Region

#Region "  Méthodes privées  "

	''' <summary>
	''' Re-entrancy guard. While an update runs, nested calls, such as those made from handlers of
	''' the update events, return without doing anything.
	''' </summary>
	Private _MajArticleSpecifiqueRunning As Boolean
	''' <summary>Permet d'optimizer la mise à jour des articles en obligeant à n'effectuer les traitement qu'une seul fois</summary>
	Public Sub MajArticleSpecifique(cde As Commande)
		If Not Me._MajArticleSpecifiqueRunning Then
			Me._MajArticleSpecifiqueRunning = True
			Try
				Me.InternalMajArticleSpecifique(cde)
			Finally
				Me._MajArticleSpecifiqueRunning = False
			End Try
		End If
	End Sub
	''' <summary>
	''' Does nothing by default. Derived forms put their article updates here and run them through
	''' MajArticleSpecifique.
	''' </summary>
	Protected Overridable Sub InternalMajArticleSpecifique(cde As Commande)

	End Sub

#End Region

#Region "  Methodes publiques  "

    ''' <summary>Effectue l'ensemble des traitement lié à la validation d'une commande</summary>
    ''' <remarks>Valeur de retour à true indique aucune erreur de validation</remarks>
    Public Overridable Function ValidateCommande(ByVal cde As Commande) As Boolean
        ' [COMPORTEMENT] Vérifie si un comportement propre au bon doit être vérifié avant de continuer. Par défaut, aucun traitement spécifique.

        ' Renvoi la valeur true, tous traitement est à effectuer par l'objet fille.
        Return True
    End Function

#End Region

#Region "  New / Mof  "

    ''' <summary>
    ''' Used when loading from XML, where every value arrives as text.
    ''' </summary>
    Friend Sub New(ByVal prest As Prestation,
     ByVal codeAnnee As String,
     ByVal codeFabricant As String,
     ByVal periode As String,
     ByVal minDate As String,
     ByVal maxDate As String,
     ByVal ordre As String,
     ByVal titre As String,
     ByVal uid As String,
     ByVal avecDtRealisation As String,
     ByVal typeFactureDefaut As String,
     ByVal avecSecteurCL As String,
     ByVal allowedTypeFacture As String,
     ByVal avecRemiseExceptionnelle As String)

        Dim dtDebut, dtFin As DateTime
        ' If either bound is missing, both are taken from the year, so the form covers that whole
        ' year. A single bound given alone is ignored.
        If String.IsNullOrEmpty(minDate) Or String.IsNullOrEmpty(maxDate) Then
            Dim an As New GallaTor.Objets.References.Annee(codeAnnee)
            dtDebut = an.PremierJour
            dtFin = an.DernierJour
        Else
            ' CDate uses the current culture, so the date text must be in a format that culture
            ' accepts.
            dtDebut = CDate(minDate)
            dtFin = CDate(maxDate)
        End If

        ' Only this flag defaults to False when it is absent. The other Boolean attributes get no
        ' such default.
        If String.IsNullOrEmpty(avecRemiseExceptionnelle) Then avecRemiseExceptionnelle = "False"

        ' Converting a string to the enum goes through its underlying integer, so periode must
        ' hold the numeric value, not the member name.
        Me.Initialize(prest, New GallaTor.Objets.References.Annee(codeAnnee), codeFabricant, CType(periode, TypePeriodeFacturation), dtDebut, dtFin, CInt(ordre), titre, uid, CBool(avecDtRealisation), typeFactureDefaut, CBool(avecSecteurCL), allowedTypeFacture, CBool(avecRemiseExceptionnelle))
    End Sub
    ''' <summary>
    ''' Copy constructor for derived forms. It copies every setting but starts with an empty Groupes
    ''' and no event handlers. During loading the groups are added after this copy is made.
    ''' </summary>
    Protected Sub New(ByVal bon As BonCommande)
        If bon Is Nothing Then Throw New ArgumentNullException("bon")
        
        With bon
            Me.Initialize(.Prestation, .Annee, .Fabricant, .TypePeriode, .MinDate, .MaxDate, .Ordre, .Titre, .UniqueId, .AvecDateRealisation, .TypeFactureDefaut, .AvecSecteurCL, .AllowedTypeFacture, .AvecRemiseExceptionnelle)
        End With
    End Sub
    Private Sub Initialize(ByVal prest As Prestation, _
                            ByVal an As GallaTor.Objets.References.Annee, _
                            ByVal codeFabricant As String, _
                            ByVal periode As TypePeriodeFacturation, _
                            ByVal minDate As DateTime, _
                            ByVal maxDate As DateTime, _
                            ByVal ordre As Integer, _
                            ByVal titre As String, _
                            ByVal uid As String, _
                            ByVal avecDtRealisation As Boolean, _
                            ByVal typeFactureDefaut As String, _
                            ByVal avecSecteurCL As Boolean, _
                            ByVal allowedTypeFacture As String, _
                            ByVal avecRemiseExceptionnelle As Boolean)

        ' Checked here so that both constructors reject a missing service.
        If prest Is Nothing Then Throw New ArgumentNullException("prest")

		Me._Prestation = prest
		Me._CodeFabricant = codeFabricant
		Me._TypePeriode = periode
		Me._Annee = an
        Me._MinDate = minDate
        Me._MaxDate = maxDate

		' The range is strict: equal bounds are rejected. For example, a dtMin equal to dtMax
		' throws.
		If Me._MinDate >= Me._MaxDate Then Throw New InvalidOperationException("La valeur du paramètre <minDate> doit être inféreure stricte à la valeur du paramètre <maxDate> (Bon de commande ID : {0}).".ToFormatInvariant(uid))

		Me._Ordre = ordre
		Me._Titre = titre
		Me._UniqueId = uid
		Me._AvecDateRealisation = avecDtRealisation
		Me._TypeFactureDefaut = typeFactureDefaut
		Me._AvecSecteurCL = avecSecteurCL
		Me._AllowedTypeFacture = allowedTypeFacture
		Me._AvecRemiseExceptionnelle = avecRemiseExceptionnelle

        ' A new or copied form never starts with the update guard set.
        Me._MajArticleSpecifiqueRunning = False
    End Sub

#End Region

End Class
End Namespace
