Option Explicit On
Option Strict On
Option Infer On

Imports System.Runtime.Serialization
Imports Lordaren.Facturation.Objets

Namespace Objets

    ''' <summary>
    ''' Classe de base pour les éléments du bilan CVO ATM (cumul)
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseBilanCvoElementAtm
        Inherits BaseBilanCvo
        Implements IElementBordereauAtm

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        Protected Sub New()
            ' Every member below forwards to the inherited Element, and the constructors only
            ' chain to the matching base constructor without adding state.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="parent">Parent de l'élément</param>
        Protected Sub New(ByVal parent As Facture)
            MyBase.New(parent)
        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="parent">Parent de l'élément</param>
        Protected Sub New(ByVal parent As Bordereau)
            MyBase.New(parent)
        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="dRow">Enregistrement à partir duquel construire l'élément</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans la table</param>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="dRow">Enregistrement à partir duquel construire l'élément</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans la table</param>
        ''' <param name="bNoDatastateChangeToPersistant">Indicateur s'il ne faut pas changer d'état pour rester en état nouvel objet après la création</param>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, _
        ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub

        ''' <summary>
        ''' Constructeur permettant la désérialisazion
        ''' </summary>
        ''' <param name="info">Objet SerializationInfo utilisé pour sérializer l'objet</param>
        ''' <param name="context">Objet StreamingContext utilisé pour sérializer l'objet</param>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' A derived class that is deserialized needs its own constructor of this shape that
            ' calls this one.
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Indicateur s'il s'agit d'un reversement ATM
        ''' </summary>
        Public ReadOnly Property EstReverseAtm() As Boolean Implements IReversementCvo.EstReverseAtm
            Get
                ' Element must implement IReversementCvo, or DirectCast throws
                ' InvalidCastException in every member of this class. These members are declared
                ' against IReversementCvo while the class lists IElementBordereauAtm, so that
                ' interface must include IReversementCvo.
                Return DirectCast(Element, IReversementCvo).EstReverseAtm
            End Get
        End Property

        ''' <summary>
        ''' Reverser l'élément dans un bordereau ATM
        ''' </summary>
        ''' <param name="bord">Bordereau ATM dans lequel reverser l'élément</param>
        Public Function ReverserAtm(ByVal bord As BordereauAtm) As Boolean Implements IReversementCvo.ReverserAtm
            ' Nothing is rejected here with ArgumentNullException before Element's implementation
            ' is reached.
            If bord Is Nothing Then
                Throw New ArgumentNullException("bord")
            End If
            ' The result is Element's own result, returned unchanged.
            Return (DirectCast(Element, IReversementCvo).ReverserAtm(bord))
        End Function

        ''' <summary>
        ''' Annuler le reversement ATM de l'élément
        ''' </summary>
        Public Function OterReversementAtm() As Boolean Implements IReversementCvo.OterReversementAtm
            ' This undoes ReverserAtm on Element, and Element's result is passed through
            ' unchanged.
            Return (DirectCast(Element, IReversementCvo).OterReversementAtm)
        End Function

        ''' <summary>
        ''' Année de la campagne
        ''' </summary>
        Public ReadOnly Property Campagne() As GallaTor.Objets.References.Annee Implements IReversementCvo.Campagne
            Get
                Return DirectCast(Element, IReversementCvo).Campagne
            End Get
        End Property

        ''' <summary>
        ''' Code demande de facturation
        ''' </summary>
        Public Shadows ReadOnly Property CodeDemandeFacturation() As Integer _
        Implements IElementBordereauAtm.CodeDemandeFacturation
            Get
                ' Shadows hides the base member of the same name. Callers holding a BaseBilanCvo
                ' reference get the base value, while callers going through this type or
                ' IElementBordereauAtm get Element's value.
                Return Element.CodeDemandeFacturation
            End Get
        End Property

        ''' <summary>
        ''' Code bordereau ATM
        ''' </summary>
        Public Shadows ReadOnly Property CodeBordereau() As Integer _
        Implements IElementBordereauAtm.CodeBordereau
            Get
                ' Shadows works here as for CodeDemandeFacturation: the value read depends on the
                ' reference type used by the caller.
                Return Element.CodeBordereau
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Classe de base pour les éléments du bilan CVO avec transfert de dette ATM
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseBilanCvoElementTransfertDetteAtm
        Inherits BaseBilanCvo
        Implements ITransfertDetteCvo

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        Protected Sub New()
            ' Every member of this class forwards to the inherited ElementTransDette, not to
            ' Element as in BaseBilanCvoElementAtm.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="parent">Parent de l'élément</param>
        Protected Sub New(ByVal parent As Cotisation)
            ' The parent is a Cotisation only, while the ATM class takes a Facture or a Bordereau.
            MyBase.New(parent)
        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="dRow">Enregistrement à partir duquel construire l'élément</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans la table</param>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="dRow">Enregistrement à partir duquel construire l'élément</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans la table</param>
        ''' <param name="bNoDatastateChangeToPersistant">Indicateur s'il ne faut pas changer d'état pour rester en état nouvel objet après la création</param>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, _
        ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub

        ''' <summary>
        ''' Constructeur permettant la désérialisazion
        ''' </summary>
        ''' <param name="info">Objet SerializationInfo utilisé pour sérializer l'objet</param>
        ''' <param name="context">Objet StreamingContext utilisé pour sérializer l'objet</param>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Indicateur si la cotisation a été retirée
        ''' </summary>
        Public ReadOnly Property HasCvoRetiree() As Boolean _
        Implements ITransfertDetteCvo.HasCvoRetiree
            Get
                ' ElementTransDette must implement ITransfertDetteCvo, or DirectCast throws
                ' InvalidCastException in every member of this class.
                Return DirectCast(ElementTransDette, ITransfertDetteCvo).HasCvoRetiree
            End Get
        End Property

        ''' <summary>
        ''' Date de retrait de la CVO
        ''' </summary>
        Public ReadOnly Property DateCvoRetiree() As Date _
        Implements ITransfertDetteCvo.DateCvoRetiree
            Get
                Return DirectCast(ElementTransDette, ITransfertDetteCvo).DateCvoRetiree
            End Get
        End Property

        ''' <summary>
        ''' Libellé d'info CVO retirée
        ''' </summary>
        Public ReadOnly Property LibelleInfoCvoRetiree() As String _
        Implements ITransfertDetteCvo.LibelleInfoCvoRetiree
            Get
                Return DirectCast(ElementTransDette, ITransfertDetteCvo).LibelleInfoCvoRetiree
            End Get
        End Property

        ''' <summary>
        ''' Libellé d'info montant CVO retirée
        ''' </summary>
        Public ReadOnly Property LibelleInfoMontantCvoRetiree() As String _
        Implements ITransfertDetteCvo.LibelleInfoMontantCvoRetiree
            Get
                Return DirectCast(ElementTransDette, ITransfertDetteCvo).LibelleInfoMontantCvoRetiree
            End Get
        End Property

        ''' <summary>
        ''' Indicateur s'il y a eu transfert de dette vers l'ATM
        ''' </summary>
        Public ReadOnly Property HasDetteCvoTransfereAtm() As Boolean _
        Implements ITransfertDetteCvo.HasDetteCvoTransfereAtm
            Get
                Return DirectCast(ElementTransDette, ITransfertDetteCvo).HasDetteCvoTransfereAtm
            End Get
        End Property

        ''' <summary>
        ''' Transférer la cotisation (montant dû) dans un bordereau de transfert vers l'ATM
        ''' </summary>
        ''' <param name="bord">Bordereau de transfert vers l'ATM dans lequel transférer la cotisation</param>
        ''' <returns>Succès de l'opération</returns>
        Public Function TransfererDetteCvoAtm(ByVal bord As BordereauTransDetteAtm) _
        As Boolean Implements ITransfertDetteCvo.TransfererDetteCvoAtm
            ' Nothing is rejected here with ArgumentNullException before ElementTransDette's
            ' implementation is reached.
            If bord Is Nothing Then
                Throw New ArgumentNullException("bord")
            End If
            Return (DirectCast(ElementTransDette, ITransfertDetteCvo).TransfererDetteCvoAtm(bord))
        End Function

        ''' <summary>
        ''' Retirer le transfert de dette à l'ATM de la cotisation
        ''' </summary>
        Public Function OterTransfertDetteCvoAtm() As Boolean Implements ITransfertDetteCvo.OterTransfertDetteCvoAtm
            ' This undoes TransfererDetteCvoAtm, and the result is passed through unchanged.
            Return (DirectCast(ElementTransDette, ITransfertDetteCvo).OterTransfertDetteCvoAtm)
        End Function

        ''' <summary>
        ''' Identifiant unique du bordereau de transfert de dette ATM
        ''' </summary>
        Public ReadOnly Property CodeBordereauTransDetteAtm() As Integer _
        Implements ITransfertDetteCvo.CodeBordereauTransDetteAtm
            Get
                Return DirectCast(ElementTransDette, ITransfertDetteCvo). _
                CodeBordereauTransDetteAtm
            End Get
        End Property

        ''' <summary>
        ''' Bordereau de transfert de dette ATM
        ''' </summary>
        Public ReadOnly Property BordereauTransDetteAtm() As BordereauTransDetteAtm _
        Implements ITransfertDetteCvo.BordereauTransDetteAtm
            Get
                Return DirectCast(ElementTransDette, ITransfertDetteCvo). _
                BordereauTransDetteAtm
            End Get
        End Property

        ''' <summary>
        ''' Libellé d'info pour le transfert de la dette CVO à l'ATM
        ''' </summary>
        Public ReadOnly Property LibelleInfoTransfertDetteAtm() As String _
        Implements ITransfertDetteCvo.LibelleInfoTransfertDetteAtm
            Get
                Return DirectCast(ElementTransDette, ITransfertDetteCvo). _
                LibelleInfoTransfertDetteAtm
            End Get
        End Property

        ''' <summary>
        ''' Année de la campagne
        ''' </summary>
        Public ReadOnly Property Campagne() As GallaTor.Objets.References.Annee Implements ITransfertDetteCvo.Campagne
            Get
                ' Campagne is read from ElementTransDette here but from Element in
                ' BaseBilanCvoElementAtm, so a change to one class does not carry over to the
                ' other.
                Return DirectCast(ElementTransDette, ITransfertDetteCvo).Campagne
            End Get
        End Property

#End Region

    End Class

End Namespace
