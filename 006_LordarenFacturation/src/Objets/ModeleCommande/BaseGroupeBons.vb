Imports System.Xml
Imports System.Collections.ObjectModel
Imports GallaTor.Objets.Core
Imports GallaTor.Xml
Imports GallaTor.Extensions
Imports <xmlns="urn:Facturation:Objets:ModeleCommande">

Namespace Objets.ModeleCommande
''' <summary>
''' Base for a set of order forms read from one embedded XML resource. Parsing happens lazily, on
''' the first read of any public property, and a derived class decides the concrete type of each
''' form.
''' </summary>
Public MustInherit Class BaseGroupeBons : Inherits BaseXmlRessourceFile

#Region "  Propriétés publiques  "

#Region "  Organisme  "

    ''' <summary>Renvoi l'organisme</summary>
	Public ReadOnly Property Organisme() As Global.Lordaren.InterServices.Objets.Organisme
		Get
			' Every getter calls LoadBons first, so reading any property parses the whole document
			' the first time.
			Me.LoadBons()
			Return Me._Organisme
		End Get
	End Property
    Private _Organisme As Global.Lordaren.InterServices.Objets.Organisme



    ''' <summary>Renvoi le code de l'organisme</summary>
	Public ReadOnly Property CodeOrganisme() As String
		Get
			Me.LoadBons()
			' _Organisme stays Nothing when no document was available to load, so an empty code is
			' returned in that case.
			If Me._Organisme Is Nothing Then
                Return String.Empty
            Else
                Return Me._Organisme.IdOrganisme
            End If
		End Get
	End Property

#End Region

#Region "  Categorie prestation  "

    ''' <summary>Renvoi l'object CategoriePrestation</summary>
    Public ReadOnly Property CategoriePrestation() As CategoriePrestation
        Get
            Me.LoadBons()
            ' There is no Nothing check here, unlike CodeOrganisme. A successful load must have
            ' set _Prestation first.
            Return Me._Prestation.Categorie
        End Get
    End Property

#End Region

#Region "  Prestation  "

    ''' <summary>Object Prestation</summary>
	Public ReadOnly Property Prestation() As Global.Lordaren.Facturation.Objets.Prestation
		Get
			Me.LoadBons()
			Return Me._Prestation
		End Get
	End Property
    Private _Prestation As Prestation

#End Region

#Region "  Bons  "

    ''' <summary>Récupère la liste des Bons</summary>
	Public ReadOnly Property Bons() As Collection(Of BonCommande)
		Get
			Me.LoadBons()
			Return Me._Bons
		End Get
	End Property
    Private ReadOnly _Bons As New Collection(Of BonCommande)

#End Region

#End Region


#Region "  Méthodes privées  "

    ''' <summary>
    ''' Set to True only after every form, group and article has been added. If an exception is
    ''' thrown partway, the flag stays False.
    ''' </summary>
    Private _Loaded As Boolean
    Private Sub LoadBons()
        If Not Me._Loaded Then
            If Me.XmlDocument IsNot Nothing Then
                Me._Bons.Clear()
                ' Définition de l'organisme et de la prestation
                Dim racines = From roots As XElement In Me.XmlDocument...<ROOT>
                              Select roots

                ' Reading an attribute on the query gives the value from the first ROOT element,
                ' or Nothing if that attribute is absent.
                Me._Organisme = Global.Lordaren.InterServices.Objets.Organisme.GetOrganisme(racines.@organisme)

                ' Existence is checked before GetPrestation so that an unknown service fails with
                ' a message naming it.
                If Not Global.Lordaren.Facturation.Objets.Prestation.PrestationExists(Me._Organisme, racines.@prestation) Then _
                    Throw New InvalidOperationException("Un bon de commande n'a pas pû être chargé, car la prestation <{0}> de ce bon n'existe pas en base de donnée.".ToFormatInvariant(racines.@prestation))

                Me._Prestation = Global.Lordaren.Facturation.Objets.Prestation.GetPrestation(Me._Organisme, racines.@prestation)
                ' The loaded service must match both the organisation and the category named in
                ' the template, or the load stops.
                If Me._Prestation.CodeOrganisme <> racines.@organisme Or Me._Prestation.CodeCategorie <> racines.@cat_prestation Then _
                    Throw New InvalidOperationException("La prestation chargée n'est pas cohérente avec l'organisme ou la catégorie.")

                ' Définition des bons de commande
                Dim bons = From bon As XElement In Me.XmlDocument...<Bon>
                           Select bon

                For Each bon As XElement In bons
                    ' Attributes are passed as raw strings and are Nothing when absent.
                    ' BonCommande converts and validates them.
                    Dim b As New BonCommande(Me._Prestation, _
                                bon.@annee, _
                                bon.@fabricant, _
                                bon.@typePeriode, _
                                bon.@dtMin, _
                                bon.@dtMax, _
                                bon.@ordre, _
                                bon.@titre, _
                                bon.@uid, _
                                bon.@avecDateRealisation, _
                                bon.@typeFactureDefaut, _
                                bon.@avecSecteurCL, _
                                bon.@allowedTypeFacture, _
                                bon.@avecRemiseExceptionnelle)

                    ' Transformation pour ajouter un comportement plus spécifique
                    Dim bnew As BonCommande = TransformBonMoreSpecific(b)

                    ' Définition des groupes associés à ce bon de commande
                    Dim groupes = From groupe As XElement In bon...<Groupe>
                                  Select groupe

                    ' Groups are attached to the transformed form, not to b. The object returned
                    ' by TransformBonMoreSpecific is therefore the one that is filled and kept.
                    For Each groupe As XElement In groupes
                        ' A group's rank is its key within the form. A second group with the same
                        ' rank makes Groupes.Add throw and stops the load.
                        Dim g As New BonGroupeArticle(bon.@uid, _
                                                        groupe.@rang, _
                                                        groupe.@titre, _
                                                        groupe.@avec_total_prix, _
                                                        groupe.@avec_total_articles)

                        ' Définition des articles associés à ce groupe d'articles, dans ce bon de commande
                        Dim articles = From article As XElement In groupe...<Article>
                                       Select article

                        For Each article As XElement In articles
                            Dim a As New BonArticle(bon.@uid, _
                                                    groupe.@rang, _
                                                    article.@rang, _
                                                    article.@cat_article, _
                                                    article.@ref_article, _
                                                    article.@readonly, _
                                                    article.@avec_detail)

                            ' A repeated article rank within one group throws here and aborts the
                            ' whole load.
                            g.Articles.Add(a)
                        Next article
                        bnew.Groupes.Add(g)
                    Next groupe
                    ' _Bons is a plain Collection, so forms are kept in document order and uid is
                    ' not checked for duplicates.
                    Me._Bons.Add(bnew)
                Next bon

                ' Précise que l'objet courant a été chargé
                Me._Loaded = True

            Else
                ' Si la propriété est à nothing, c'est que l'on en a disposé
                ' par méconnaissance (l'objet a été créé avec un document xml
                ' lui a été affecté, puis le document xml a été désaffecté afin
                ' de libéré de la mémoire). L'information est ici perdue. Ainsi,
                ' on part du postulat que le document xml a été affecté à l'objet
                ' afin que ce dernier en exploite les informations.
                Me.ResetXmlDocument()

                ' Demande que l'objet soit à nouveau chargé.
                Me._Loaded = False
                If Me.XmlDocument IsNot Nothing Then Me.LoadBons()
            End If
        End If
    End Sub

#End Region

#Region "  Mof  "

    ''' <summary>
    ''' The assembly and resource name are handed to the base class, which reads the embedded XML
    ''' document.
    ''' </summary>
    Protected Sub New(ByVal ass As System.Reflection.Assembly, ByVal configRessourceName As String)
        MyBase.New(ass, configRessourceName)
    End Sub

    ''' <summary>
    ''' Called once per form, before its groups are added. The result must not be Nothing, because
    ''' its Groupes are filled next. It may be b itself or a derived form built with BonCommande's
    ''' protected copy constructor.
    ''' </summary>
    Protected MustOverride Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande

#End Region

End Class
End Namespace
