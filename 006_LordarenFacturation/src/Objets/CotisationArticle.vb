Option Explicit On
Option Infer Off
Option Strict On
Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports CB = GallaTor
Imports CBFS = GallaTor.FastSerializer
Imports CBCore = GallaTor.Objets.Core
Namespace Objets

#Region " Classe CotisationArticle "

''' <summary>
''' Article d'une cotisation (géré par CotisationPiece).
''' </summary>
<Serializable()> _
Public NotInheritable Class CotisationArticle
    Inherits BaseArticle
    Implements CBCore.ICopyable(Of CotisationArticle)


#Region "Constructeurs"

    ''' <summary>
    ''' Line whose amounts come from poultry details: its own quantity stays 0 and one sub-line is
    ''' built per detail. SetParentElements runs first because each sub-line copies this line's
    ''' TypePiece and DatePiece, and tariffs are looked up at DatePiece.
    ''' </summary>
    Public Sub New(ByVal typePiece As String, _
                   ByVal dtPiece As Date, _
                   ByVal codeModeDecompte As String, _
                   ByVal bSelectionne As Boolean, _
                   ByVal bFacultatif As Boolean, _
                   ByVal detCvoVolaille As DetailCotisationVolailleCollection)
        ' Appelle le constructeur commun.
        MyBase.New(GetType(CotisationArticle))

        ' Êtes-vous prêt ?...
        If (typePiece Is Nothing) Then Throw New ArgumentNullException("typePiece")
        ' Date is a value type, so this compares against its default value (midnight, 1 January
        ' 0001) and rejects it.
        If (dtPiece = Nothing) Then Throw New ArgumentNullException("dtPiece")
        If (codeModeDecompte Is Nothing) Then Throw New ArgumentNullException("codeModeDecompte")
        If (detCvoVolaille Is Nothing) Then Throw New ArgumentNullException("detCvoVolaille")

        '
        Me.SetParentElements(dtPiece, typePiece)
        '
        MyBase.TarifArticle = Nothing
        Me.NombreElement = 0.0D
        Me._CodeModeDecompte = codeModeDecompte
        Me._Selectionne = bSelectionne
        Me._Facultatif = bFacultatif
        ' The collection must exist before MajSousArticle runs. That method exits at once when
        ' HasSousArticles is False, so leaving it Nothing would build no sub-lines. MajSousArticle
        ' then accepts only the code "CVOV" and throws for any other.
        Me._ColSousArticles = CotisationArticleCollection.NewInstance ' simi-pour-mise-à-jour
        '
        Me.MajSousArticle(detCvoVolaille)
    End Sub

    ''' <summary>
    ''' Plain line with its own tariff and quantity. The sub-collection stays Nothing, so the
    ''' quantity is kept rather than forced to 0; it is not range-checked.
    ''' </summary>
    Public Sub New(ByVal typePiece As String, _
                   ByVal dtPiece As Date, _
                   ByVal codeModeDecompte As String, _
                   ByVal bSelectionne As Boolean, _
                   ByVal bFacultatif As Boolean, _
                   ByVal quantite As Decimal, _
                   ByVal tarif As TarifArticle)
        ' Appelle le constructeur commun.
        MyBase.New(GetType(CotisationArticle))

        ' Êtes-vous prêt ?...
        If (typePiece Is Nothing) Then Throw New ArgumentNullException("typePiece")
        If (dtPiece = Nothing) Then Throw New ArgumentNullException("dtPiece")
        If (codeModeDecompte Is Nothing) Then Throw New ArgumentNullException("codeModeDecompte")
        If (tarif Is Nothing) Then Throw New ArgumentNullException("tarif")

        '
        Me.SetParentElements(dtPiece, typePiece)
        '
        MyBase.TarifArticle = tarif
        Me.NombreElement = quantite
        Me._CodeModeDecompte = codeModeDecompte
        Me._Selectionne = bSelectionne
        Me._Facultatif = bFacultatif
        Me._ColSousArticles = Nothing
    End Sub

    ''' <summary>
    ''' Line whose sub-line is a flat-rate tariff chosen from tarifs; the code must be "CIMF". cot
    ''' is not checked here, but MajSousArticle reads its properties, so Nothing fails there with
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal typePiece As String, _
                   ByVal dtPiece As Date, _
                   ByVal codeModeDecompte As String, _
                   ByVal bSelectionne As Boolean, _
                   ByVal bFacultatif As Boolean, _
                   ByVal tarifs As TarifArticleCollection, _
                   ByVal cot As Cotisation)
        ' Appelle le constructeur commun.
        MyBase.New(GetType(CotisationArticle))

        ' Êtes-vous prêt ?...
        If (typePiece Is Nothing) Then Throw New ArgumentNullException("typePiece")
        If (dtPiece = Nothing) Then Throw New ArgumentNullException("dtPiece")
        If (codeModeDecompte Is Nothing) Then Throw New ArgumentNullException("codeModeDecompte")
        If (tarifs Is Nothing) Then Throw New ArgumentNullException("tarifs")

        '
        Me.SetParentElements(dtPiece, typePiece)
        '
        MyBase.TarifArticle = Nothing
        Me.NombreElement = 0.0D
        Me._CodeModeDecompte = codeModeDecompte
        Me._Selectionne = bSelectionne
        Me._Facultatif = bFacultatif
        ' Must be set before MajSousArticle for the same reason as in the poultry constructor.
        Me._ColSousArticles = CotisationArticleCollection.NewInstance  ' simi-pour-mise-à-jour
        '
        Me.MajSousArticle(tarifs, cot)
    End Sub

    Private Sub New(ByVal info As SerializationInfo, _
                    ByVal context As StreamingContext)
        ' Appelle le constructeur commun.
        MyBase.New(info, context)
    End Sub
#End Region

#Region " Core Serialization "

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
                                       ByVal context As StreamingContext)
        ' Appeler la méthode héritée.
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Sérialise les données d'instance de cette classe dérivée à l'aide de
    ''' l'appareil de sérialisation spécifié.
    ''' </summary>
    ''' <param name="writer">
    ''' Le <c>SerializationWriter</c> à utiliser pour la sérialisation.
    ''' </param>
    ''' <param name="context">
    ''' Tout objet nécessaire pour terminer la sérialisation.
    ''' </param>
    ''' <seealso cref="CTX" />
    ''' <remarks>
    ''' Vous devez appeler cette méthode de base de manière à sauvegarder les données de cet
    ''' objet.
    ''' </remarks>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As CBFS.SerializationWriter, ByVal context As Object)
        ' Êtes-vous prêt ?...
        If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

        ' Appeler la méthode héritée.
        MyBase.InternalSerializeOwnedData(writer, context)

        ' Éléments associés à cet objet.
        writer.WriteOptimized(Me.CodeModeDecompte)
        ' These four writes must stay in the same order as the reads in
        ' InternalDeserializeOwnedData. Changing one side alone breaks data already written.
        writer.Write(Me._Selectionne)
        writer.Write(Me.Facultatif)
        writer.WriteObject(Me._ColSousArticles)
    End Sub

    ''' <summary>
    ''' Désérialise les données d'instance de cette classe de base à l'aide de
    ''' l'appareil de sérialisation spécifié.
    ''' </summary>
    ''' <param name="reader">
    ''' La <c>SerializationReader</c> à utiliser pour la désérialisation.
    ''' </param>
    ''' <param name="context">
    ''' Tout objet nécessaire pour terminer la désérialisation.
    ''' </param>
    ''' <seealso cref="CTX" />
    ''' <remarks>
    ''' Vous devez appeler cette méthode de base de manière à récupérer les données de cet
    ''' objet.
    ''' </remarks>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As CBFS.SerializationReader, ByVal context As Object)
        ' Êtes-vous prêt ?...
        If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

        ' Appeler la méthode héritée.
        MyBase.InternalDeserializeOwnedData(reader, context)

        ' Éléments associés à cet objet.
        With reader
            Me._CodeModeDecompte = .ReadOptimizedString
            Me._Selectionne = .ReadBoolean
            Me._Facultatif = .ReadBoolean
            ' HasSousArticles depends only on whether this reference is Nothing. Plain lines must
            ' come back with Nothing here, and lines built for sub-lines with a collection, even
            ' an empty one.
            Me._ColSousArticles = CType(.ReadObject(), CotisationArticleCollection)
        End With
    End Sub
#End Region

#Region " Core Copy "
    ''' <summary>
    ''' Retourne une copie du CotisationArticle actuel.
    ''' </summary>
    ''' <include file='Lordaren.Facturation.Miscellaneous.xml' path='docs/doc[@for="Runtime"]/*' />
    Public Shadows Function Copy() As CotisationArticle Implements CBCore.ICopyable(Of CotisationArticle).Copy
        ' The base copy is cast back, so CopyCore must return a CotisationArticle or the cast
        ' throws.
        Return CType(MyBase.CopyCore, CotisationArticle)
    End Function
#End Region

#Region " Core Reload "
    ''' <summary>
    ''' If implemented in the derived class, this function replaces the current instance's contents with the last version of the data from the database and returns True.
    ''' </summary>
    ''' <returns>Boolean        If implemented in the derived class, this function returns True if the object is successfully updated, False otherwise.</returns>
    ''' <remarks>If not implemented in the derived class, the function throws a NotSupportedException.</remarks>
    ''' <include file='Lordaren.Facturation.Miscellaneous.xml' path='docs/doc[@for="ReloadOperation"]/*' />
    ''' <exception cref="NotSupportedException">Reload is not supported on CotisationArticle objects.</exception>
    Public Shadows Function Reload() As Boolean
        ' Reload is not supported on children objects in dictionary
        MyBase.ThrowNoReloadSupportException()
        Return False
    End Function

    ''' <summary>
    ''' Returns a DataRow from the internal database query result for the current CotisationArticle object.
    ''' </summary>
    ''' <value>A DataRow or Nothing.</value>
    ''' <remarks>Returns Nothing for CotisationArticle objects.</remarks>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            Return Nothing
        End Get
    End Property
#End Region

#Region " Core Save "
    ''' <summary>
    ''' Returns a DBWorker used to save the data of current CotisationArticle object.
    ''' </summary>
    ''' <value>A DBWorker or Nothing.</value>
    ''' <remarks>Returns Nothing for CotisationArticle objects.</remarks>
    Protected Overrides ReadOnly Property UpdateDataWorker() As CB.Data.DBWorker
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' If implemented in the derived class, saves the current CotisationArticle object to the database.
    ''' </summary>
    ''' <returns>Boolean         If implemented in the derived class, returns True if the CotisationArticle was successfully saved.</returns>
    ''' <remarks>The function throws a NotSupportedException on CotisationArticle objects.</remarks>
    ''' <include file='Lordaren.Facturation.Miscellaneous.xml' path='docs/doc[@for="SaveToDatabase"]/*' />
    ''' <exception cref="NotSupportedException">
    ''' SaveToDatabase is not implemented on CotisationArticle objects.
    ''' </exception>
    Public Shadows Function SaveToDatabase() As Boolean
        MyBase.ThrowNoSaveToDatabaseSupportException()
        Return False ' Unreachable code
    End Function
#End Region


#Region " Core DoMyBaseSaveEntity "
    ''' <summary>
    ''' If implemented in the derived class, performs save operations on the current object.
    ''' </summary>
    ''' <param name="mode">Denotes the process of the DoMyBaseSaveEntity function.</param>
    ''' <returns>Boolean      Always returns False for CotisationArticle objects.</returns>
    ''' <include file='Lordaren.Facturation.Miscellaneous.xml' path='docs/doc[@for="DoSaveExecution"]/*' />
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
        ' Always False: this line is never saved to the database on its own.
        Return False
    End Function
#End Region

#Region " Core Type de base "
    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Article d'une cotisation"
        End Get
    End Property
#End Region

#Region " Core overrides "
    ''' <include file='Lordaren.Facturation.CodeDoc.xml' path='docs/doc[@for="CotisationArticle.NombreElement"]/*' />
    Public Shadows Property NombreElement() As Decimal     ' Non-shared
        Get
            Return MyBase.NombreElement
        End Get
        Set(ByVal value As Decimal)
            ' When sub-lines exist, their quantities carry the amount, so any value set here
            ' becomes 0. Changed is raised only on a real change; Decimal.Equals compares values,
            ' so 1.0 and 1.00 count as equal.
            If (Me.HasSousArticles) Then value = 0@
            If (Not Me.NombreElement.Equals(value)) Then
                MyBase.NombreElement = value
                Me.OnChanged(EventArgs.Empty)
            End If
        End Set
    End Property
#End Region

#Region " Champs "
    Private _CodeModeDecompte As String
    Private _Selectionne As Boolean
    Private _Facultatif As Boolean

    ''' <summary>
    ''' Liste des sous-articles lorsque l'article est un article de décompte
    ''' par départements.
    ''' </summary>
    Private _ColSousArticles As CotisationArticleCollection
#End Region

#Region " Evénements "
    Public Event Changed As EventHandler

    ''' <summary>
    ''' Raised by the NombreElement and Selectionne setters; CotisationArticleDictionary relays it
    ''' as CotisationArticleUpdated.
    ''' </summary>
    Private Sub OnChanged(ByVal e As EventArgs)
        RaiseEvent Changed(Me, e)
    End Sub
#End Region


#Region " Override du TarifArticle "
    ''' <include file='Lordaren.Facturation.CodeDoc.xml' path='docs/doc[@for="TarifArticle"]/*' />
    Public Shadows ReadOnly Property TarifArticle() As TarifArticle
        Get
            ' Read-only through a CotisationArticle reference; only the constructors set the
            ' tariff, on the base.
            Return MyBase.TarifArticle
        End Get
    End Property
#End Region


#Region " Override des données parents "
    ''' <summary>
    ''' Mise à jour des données parents pour tous les sous-éléments gérés par cet objet.
    ''' </summary>
    ''' <param name="dtCreation">Date de la pièce parente.</param>
    ''' <param name="typePiece">Type de la pièce parente (référence dans la table TypePieceComptable).</param>
    Protected Friend Overrides Sub SetParentElements(ByVal dtCreation As Date, ByVal typePiece As String)
        If (Me.HasSousArticles) Then
            ' In the constructors the collection is still Nothing here, so only the base is
            ' updated. Later calls also move every sub-line to the new date and type.
            For Each detail As CotisationArticle In Me.SousArticles
                detail.SetParentElements(dtCreation, typePiece)
            Next
        End If
        MyBase.SetParentElements(dtCreation, typePiece)
    End Sub

    ''' <include file='Lordaren.Facturation.CodeDoc.xml' path='docs/doc[@for="TypePiece"]/*' />
    Friend ReadOnly Property TypePiece() As String
        Get
            Return MyBase.ParentTypePiece
        End Get
    End Property

    ''' <include file='Lordaren.Facturation.CodeDoc.xml' path='docs/doc[@for="DatePiece"]/*' />
    Friend ReadOnly Property DatePiece() As Date
        Get
            Return MyBase.ParentDateCreation
        End Get
    End Property
#End Region

#Region " Gestion des sous-articles "
    ''' <summary>
    ''' Retourne True s'il y a des sous-articles pour cet article de cotisation.
    ''' </summary>
    Public ReadOnly Property HasSousArticles() As Boolean
        Get
            ' An empty collection still counts. A line built for sub-lines keeps quantity 0 and
            ' takes its amounts from its sub-lines even when none were added.
            Return (Me._ColSousArticles IsNot Nothing)
        End Get
    End Property
#End Region

#Region " Propriétés "
    ''' <summary>
    ''' Retourne le code du décompte.
    ''' </summary>
    ''' <remarks>
    ''' Le décompte est un des types suivants :
    ''' <list type="table">
    ''' <listheader>
    ''' <term>Valeur</term> <description>Description</description>
    ''' </listheader>
    ''' <item>
    ''' <term>FIxeForm</term> <description>Forfait fixe (ajusté au montant prévisionnel)</description>
    ''' </item>
    ''' <item>
    ''' <term>FIxeTout</term> <description>Forfait fixe (tout capacité de production)</description>
    ''' </item>
    ''' <item>
    ''' <term>CVOo</term> <description>Cotisations volailles (Ovins)</description>
    ''' </item>
    ''' <item>
    ''' <term>CVOc</term> <description>Cotisations volailles (Caprins)</description>
    ''' </item>
    ''' <item>
    ''' <term>CIMf</term> <description>Cotisations version simplifiée (forfait)</description>
    ''' </item>
    ''' <item>
    ''' <term>CIMd</term> <description>Cotisations version simplifiée</description>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public ReadOnly Property CodeModeDecompte() As String
        Get
            Return Me._CodeModeDecompte
        End Get
    End Property

    Public ReadOnly Property IsCvoOvinCaprin() As Boolean
        Get
            Select Case Me.CodeModeDecompte
                ' True only for these four exact codes; any other value, including Nothing, gives
                ' False.
                Case "CVOO", "CVOC", "FIRT", "FIOF" : Return True
                Case Else : Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Marque l'article comme "sélectionné"
    ''' </summary>
    Public Property Selectionne() As Boolean
        Get
            Return Me._Selectionne
        End Get
        Set(ByVal value As Boolean)
            ' Sub-lines are switched before this line's own flag, each one recalculating and
            ' raising its own Changed. The dictionary subscribes only to the lines added to it, so
            ' holders see the change through this line's Changed, which is raised last.
            If (Not Me._Selectionne.Equals(value)) Then
                MyBase.OnPropertyChanging("Selectionne")
                If (Me.HasSousArticles) Then
                    For Each detail As CotisationArticle In Me._ColSousArticles
                        detail.Selectionne = value
                    Next
                End If

                Me._Selectionne = value
                MyBase.OnPropertyChanged("Selectionne")
                '
                Me.CalculMontant()
                Me.OnChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si l'article est facultatif.
    ''' </summary>
    Public ReadOnly Property Facultatif() As Boolean
        Get
            Return Me._Facultatif
        End Get
    End Property

    ''' <summary>
    ''' Retourne la liste des sous articles.
    ''' </summary>
    Public ReadOnly Property SousArticles() As CotisationArticleCollection
        Get
            Return Me._ColSousArticles
        End Get
    End Property

    ''' <summary>
    ''' Retourne le nombre d'articles sélectionnés.
    ''' </summary>
    ''' <returns>Retourne 1 s'il n'y a pas de sous-articles et au minimum 0 sinon.</returns>
    Public ReadOnly Property NombreArticles() As Integer
        Get
            If (Not Me.HasSousArticles) Then
                Return 1
            Else
                ' Without sub-lines the result is 1 whatever Selectionne is. With sub-lines only
                ' selected ones count, so an empty collection gives 0.
                Return (From a In Me.SousArticles Where a.Selectionne).Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retounrne la quantité des articles sélectionnés (si des sous articles sont
    ''' définis pour cet objet, la méthode renvoi 0, car ce sont alors les sous
    ''' articles sélectionnés qui font foi.
    ''' </summary>
    Public ReadOnly Property ReelNombreElement() As Decimal
        Get
            ' Gives 0 for unselected lines and for lines with sub-lines, so labels built from it
            ' show 0 in those cases.
            If (Not Me._Selectionne) OrElse (Me.HasSousArticles) Then
                Return 0D
            Else
                Return MyBase.NombreElement
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retounrne le montant HT total des articles sélectionnés.
    ''' </summary>
    Public ReadOnly Property ReelHT() As Decimal
        Get
            If (Not Me._Selectionne) Then
                Return 0D
            ElseIf (Not Me.HasSousArticles) Then
                Return MyBase.Net.HT
            Else
                ' An empty sub-collection sums to 0.
                Return (From a In Me.SousArticles _
                        Where a.Selectionne _
                        Select a.Net.HT).Sum
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retounrne la somme de Tva totale des articles sélectionnés.
    ''' </summary>
    Public ReadOnly Property ReelTva() As Decimal
        Get
            If (Not Me._Selectionne) Then
                Return 0D
            ElseIf (Not Me.HasSousArticles) Then
                Return MyBase.Net.Tva
            Else
                Return (From a In Me.SousArticles _
                        Where a.Selectionne _
                        Select a.Net.Tva).Sum
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retounrne le montant TTC total des articles sélectionnés.
    ''' </summary>
    Public ReadOnly Property ReelTtc() As Decimal
        Get
            If (Not Me._Selectionne) Then
                Return 0D
            ElseIf (Not Me.HasSousArticles) Then
                Return MyBase.Net.Ttc
            Else
                Return (From a In Me.SousArticles _
                        Where a.Selectionne _
                        Select a.Net.Ttc).Sum
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne le taux de Tva au format 0,00% entre parenthèse.
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property LibelleTauxTvaParenthese() As String
        Get
            If (Me.TarifArticle IsNot Nothing) Then
                ' The P2 specifier multiplies by 100, so a TauxTva of 0.2 shows as 20.00 % with
                ' the culture's separators. The fallback literal is fixed and does not follow the
                ' culture.
                Return "({0:P2})".ToFormat(Me.TarifArticle.TauxTva)
            Else
                Return "(0,00 %)"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne le libellé complet de l'article de type "Nombre d'éléments x Montant HT".
    ''' </summary>
    Public ReadOnly Property LibelleNombreElementPrixRemise() As String
        Get
            If (Me.TarifArticle IsNot Nothing) Then
                If (Not Me.TauxRemise = 0D) Then
                    ' The discount part appears only when TauxRemise is not 0. The quantity shown
                    ' is ReelNombreElement, so an unselected line shows 0.
                    Return "{0}  {1:N2}  x  {2:C2} (Remise {3:P2})".ToFormat(Me.ReelNombreElement, Me.TarifArticle.Libelle, Me.MontantUnitTotalHT, Me.TauxRemise)
                Else
                    Return "{0}  {1:N2}  x  {2:C2}".ToFormat(Me.ReelNombreElement, Me.TarifArticle.Libelle, Me.MontantUnitTotalHT)
                End If
            Else
                Return "! ERROR !"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne le libellé complet de l'article de type "Nombre d'éléments x Montant HT".
    ''' </summary>
    Public ReadOnly Property LibelleNombreElementPrix() As String
        Get
            If (Me.TarifArticle IsNot Nothing) Then
                Return "{0}  {1:N2}  x  {2:C2}".ToFormat(Me.ReelNombreElement, Me.TarifArticle.Libelle, Me.MontantUnitTotalHT)
            Else
                Return "! ERROR !"
            End If
        End Get
    End Property
#End Region

#Region " Overrides "
    ''' <summary>
    ''' The Reel* amounts and the labels all depend on the computed amounts. Their notifications
    ''' therefore bracket the base computation, so bindings refresh them after every recalculation.
    ''' </summary>
    Protected Overrides Sub CalculMontant()
        '
        MyBase.OnPropertyChanging("ReelNombreElement", "ReelHT", "ReelTva", "ReelTtc", _
                                  "LibelleTauxTvaParenthese", "LibelleNombreElementPrixRemise", "LibelleNombreElementPrix")
        MyBase.CalculMontant()

        MyBase.OnPropertyChanged("ReelNombreElement", "ReelHT", "ReelTva", "ReelTtc", _
                                 "LibelleTauxTvaParenthese", "LibelleNombreElementPrixRemise", "LibelleNombreElementPrix")
    End Sub
#End Region

#Region " Méthodes "
    Public Sub MajSousArticle(ByVal detCvoVolaille As DetailCotisationVolailleCollection)
        ' Ne pas agir s'il n'y a pas de sous-articles prévus ici.
        If (Not Me.HasSousArticles) Then Exit Sub

        ' Êtes-vous prêt ?...
        If (detCvoVolaille Is Nothing) Then Throw New ArgumentNullException("detCvoVolaille")
        If (Me.CodeModeDecompte <> "CVOV") Then
            Throw New InvalidOperationException("La mise à jour des sous-article à partir d'un <DetailCotisationVolailleCollection> n'est pas prévue pour un article dont le mode de décompte est {0}.".ToFormatInvariant(Me.CodeModeDecompte))
        End If

        ' Repartir sur de nouvelles bases.
        Me._ColSousArticles = CotisationArticleCollection.NewInstance
        ' Clearing the selection while the new collection is still empty cascades to nothing. It
        ' makes the final assignment a real change, so setting it to True at the end selects every
        ' new sub-line and raises Changed.
        Me.Selectionne = False

        ' Ajouter chaque article...
        '   - Facultatif si l'article de décompte est facultatif
        '   - Non sélectionnés par défaut
        For Each det As DetailCotisationVolaille In detCvoVolaille
            ' A missing tariff throws in mid-loop. The line is then left unselected, holding only
            ' the sub-lines added so far.
            Dim tarif As TarifArticle = det.GetTarif(Me.DatePiece)
            If (tarif Is Nothing) Then
                Throw New InvalidOperationException("Aucun tarif valide n'a pu être trouvé pour la référence {0} à la date du {1}.".ToFormatInvariant(det.CategorieAtmVolaille.CodeCatRefComplet, Me.DatePiece))
            End If
            ' Each sub-line uses the detail's IdentiteEntiteMetier as its code, starts unselected
            ' and inherits Facultatif. The quantity is divided by 1000, so a detail quantity of
            ' 2500 gives 2.5.
            Me._ColSousArticles.Add(New CotisationArticle(Me.TypePiece, Me.DatePiece, det.IdentiteEntiteMetier, False, Me.Facultatif, det.Quantite / 1000D, tarif))
        Next
        ' With no details the line stays unselected; otherwise True also selects every new
        ' sub-line.
        Me.Selectionne = (Me._ColSousArticles.Count > 0)
        '
        Me.CalculMontant()
    End Sub

    Public Sub MajSousArticle(ByVal tarifs As TarifArticleCollection, ByVal cot As Cotisation)
        ' Ne pas agir s'il n'y a pas de sous-articles prévus ici.
        If (Not Me.HasSousArticles) Then Exit Sub

        ' Êtes-vous prêt ?...
        If (tarifs Is Nothing) Then Throw New ArgumentNullException("tarifs")
        If (Me.CodeModeDecompte <> "CIMF") Then
            Throw New InvalidOperationException("La mise à jour des sous-article à partir d'une liste de tarifs n'est pas prévue pour un article dont le mode de décompte est {0}.".ToFormatInvariant(Me.CodeModeDecompte))
        End If

        ' D'abord, déterminer s'il faut utiliser un tarif ou un autre,
        Dim prendreTarifBovin As Boolean = False
        ' A positive simulated CVO decides by amounts. The bovine tariff is taken only when the
        ' bovine part strictly exceeds ovine plus caprine: 120 against 80 + 50 = 130 picks the
        ' other tariff, and a tie does too. Without a simulation, the grouping species "B"
        ' decides.
        If (cot.SimulationCvoHT > 0@) Then
            If (cot.SimulationCvoBovinHT > (cot.SimulationCvoOvinsHT + cot.SimulationCvoCaprinsHT)) Then
                prendreTarifBovin = True
            End If
        Else
            prendreTarifBovin = (cot.EspeceRegroupement = "B")
        End If

        ' Repartir sur de nouvelles bases.
        Me._ColSousArticles = CotisationArticleCollection.NewInstance
        Me.Selectionne = False

        ' Ajouter chaque article...
        '   - Avec la quantité de 1
        '   - Facultatif si l'article de décompte est facultatif
        '   - Non sélectionnés par défaut
        For Each art As TarifArticle In tarifs
            ' Every tariff of the chosen special type is added with quantity 1, its TypeSpecial as
            ' code, unselected and with this line's Facultatif. All other tariffs are ignored.
            If (prendreTarifBovin And (art.TypeSpecial = "CVBF")) Then
                Me._ColSousArticles.Add(New CotisationArticle(Me.TypePiece, Me.DatePiece, art.TypeSpecial, False, Me.Facultatif, 1D, art))
            End If
            If (Not prendreTarifBovin And (art.TypeSpecial = "CVOF")) Then
                Me._ColSousArticles.Add(New CotisationArticle(Me.TypePiece, Me.DatePiece, art.TypeSpecial, False, Me.Facultatif, 1D, art))
            End If
        Next
        ' The single-forfait rule is enforced only with AvecCieEquarrissage; otherwise zero or
        ' several sub-lines are kept. The throw comes after the sub-collection was replaced, so
        ' the line is left unselected.
        If (Me._ColSousArticles.Count <> 1) And cot.AvecCieEquarrissage Then
            Throw New InvalidOperationException("Pour le mode de décompte 'CIMF', il doit y avoir exactement un forfait valide pour les sous-articles.")
        End If
        ' Selected only when both flags hold; the value cascades to all sub-lines.
        Me.Selectionne = (cot.AvecCieEquarrissage And cot.SimulationIsForfait)
        Me.CalculMontant()
    End Sub

#End Region

End Class
#End Region

#Region " Dictionnaire de CotisationArticle "
''' <summary>
''' Collection de CotisationArticle.
''' </summary>
<Serializable()> _
Public NotInheritable Class CotisationArticleCollection
    Inherits CBCore.BaseGenericCollection(Of CotisationArticle)

    Private Sub New()
        ' Appelle le constructeur commun.
        MyBase.New()
    End Sub
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Appelle le constructeur commun.
        MyBase.New(info, context)
    End Sub


#Region " Core Serialization "
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Appeler la méthode héritée.
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Core NewInstance "
    ''' <summary>
    ''' Crée une instance vide pour cette classe.
    ''' </summary>
    ''' <returns></returns>
    ''' <include file='Lordaren.Facturation.Miscellaneous.xml' path='docs/doc[@for="NewInstance"]/*' />
    Public Shared Function NewInstance() As CotisationArticleCollection
        Return New CotisationArticleCollection
    End Function

    ''' <summary>
    ''' Crée une instance de cette classe à partir du résultat d'une requête à la base de données.
    ''' </summary>
    ''' <param name="queryResult">Un result d'une requête (ex.: provenant d'une table ou d'une vue) ne peut pas être Nothing (Null).</param>
    ''' <returns>Retourne une instance de la classe. Généralement, l'instance n'est pas sauvegardée à ce moment.</returns>
    ''' <remarks>
    ''' La méthode shared "NewInstance" permet d'utiliser l'héritage du constructeur.
    ''' Car il est impossible en .NET d'hériter du constructeur.
    ''' </remarks>
    ''' <exception cref="ArgumentNullException">queryResult is a null reference (Nothing in Visual Basic).</exception>
    ''' <include file='Lordaren.Facturation.Miscellaneous.xml' path='docs/doc[@for="NewInstanceFrom"]/*' />
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CotisationArticle)) As CotisationArticleCollection
        Dim col As New CotisationArticleCollection
        col.InitializeCollection(queryResult)
        Return col
    End Function

#End Region

End Class

''' <summary>
''' Dictionnaire de CotisationArticle.
''' </summary>
<Serializable()> _
Public NotInheritable Class CotisationArticleDictionary
    Inherits Dictionary(Of String, CotisationArticle)


#Region "Gestion d'événements"

    Public Event CotisationArticleUpdated As EventHandler(Of CotisationArticleUpdatedEventArgs)

    Private Sub OnCotisationArticleUpdated(ByVal e As CotisationArticleUpdatedEventArgs)
        RaiseEvent CotisationArticleUpdated(Me, e)
    End Sub

    Private Sub HandleOnChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Every change of an article is reported with the Sauvegarde action. sender must be a
        ' CotisationArticle, or the cast throws InvalidCastException.
        Me.OnCotisationArticleUpdated(New CotisationArticleUpdatedEventArgs(CType(sender, CotisationArticle), CBCore.ActionRealiseSurObjet.Sauvegarde))
    End Sub

#End Region


#Region " Constructeurs "
    Public Sub New()
        ' Appelle le constructeur commun.
        MyBase.New()
    End Sub

    Public Sub New(ByVal queryResult As IEnumerable(Of CotisationArticle))
        ' Appelle le constructeur commun.
        MyBase.New()
        If (queryResult Is Nothing) Then
            Throw New ArgumentNullException("queryResult")
        End If

        '
        For Each pc As CotisationArticle In queryResult
            ' Keyed by CodeModeDecompte, so two articles with the same code make Add throw
            ' ArgumentException.
            Me.Add(pc.CodeModeDecompte, pc)
        Next
    End Sub

    ''' <summary>
    ''' Shadows hides the base Add only for calls made through CotisationArticleDictionary. Adding
    ''' through a Dictionary or IDictionary reference, or through the indexer, attaches no handler.
    ''' The handler is attached before MyBase.Add, which throws ArgumentNullException on a Nothing
    ''' key and ArgumentException on a duplicate.
    ''' </summary>
    Public Shadows Sub Add(ByVal codeModeDecompte As String, ByVal cotisArticle As CotisationArticle)
        ' Êtes-vous prêt ?
        If (cotisArticle Is Nothing) Then Throw New ArgumentNullException("cotisArticle")

        ' Ajouter le nouvel article en pointant sur notre événement.
        AddHandler cotisArticle.Changed, AddressOf Me.HandleOnChanged
        MyBase.Add(codeModeDecompte, cotisArticle)
    End Sub

    Public Overloads Sub Remove(ByVal key As String)
        ' Dépointer de l'événèement puis supprimer l'article du dictionnaire.
        RemoveHandler Me.Item(key).Changed, AddressOf Me.HandleOnChanged
        MyBase.Remove(key)
    End Sub

#End Region

#Region " Core Serialization "
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Appelle le constructeur commun.
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Appeler la méthode héritée.
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Core "
    ''' <summary>
    ''' Attaches HandleOnChanged to every value without detaching first. Calling it on values
    ''' already hooked makes each change raise CotisationArticleUpdated more than once.
    ''' </summary>
    Friend Sub ReconnectEvents()
        For Each _Article As CotisationArticle In Me.Values
            ' Ajouter le nouvel article en pointant sur notre événement.
            AddHandler _Article.Changed, AddressOf Me.HandleOnChanged
        Next
    End Sub
#End Region


#Region " Propriétés "
    ''' <summary>
    ''' Retourne la liste de tous les articles de cotisations.
    ''' </summary>
    Public ReadOnly Property Articles() As CotisationArticleCollection
        Get
            ' Built afresh on each call. A line with sub-lines is replaced by its sub-lines and
            ' does not appear itself, and adding to the result does not change the dictionary.
            Dim col As CotisationArticleCollection = CotisationArticleCollection.NewInstance
            For Each art As CotisationArticle In Me.Values
                If (art.HasSousArticles) Then
                    For Each sousart As CotisationArticle In art.SousArticles
                        col.Add(sousart)
                    Next
                Else
                    col.Add(art)
                End If
            Next
            Return col
        End Get
    End Property

    ''' <summary>
    ''' Retourne un objet contenant les TotauxCVO selon leur catégorie cantonale.
    ''' </summary>
    ''' <value>ITotauxCvo</value>
    Public ReadOnly Property BilanCvo() As ITotauxCvo
        Get
            Dim oCVO As New TotalCvo
            For Each art As CotisationArticle In Me.Articles
                ' Only entries of the flattened list are tested, so for lines with sub-lines each
                ' sub-line's own Selectionne decides.
                If (art.Selectionne) Then oCVO.AddCvo(art, False)
            Next
            Return oCVO
        End Get
    End Property
#End Region

#Region "Méthodes privées"
    Friend Sub UpdateDatePiece(ByVal dt As Date)
        ' Keeps each article's type and changes only the date; SetParentElements carries it on to
        ' sub-lines.
        For Each art As CotisationArticle In Me.Values
            art.SetParentElements(dt, art.TypePiece)
        Next
    End Sub
    Friend Sub UpdateTypePiece(ByVal t As String)
        ' Keeps each article's date and changes only the type, sub-lines included.
        For Each art As CotisationArticle In Me.Values
            art.SetParentElements(art.DatePiece, t)
        Next
    End Sub

#End Region

End Class

#End Region

#Region " EventArgs "
<DebuggerStepThrough()> _
Public NotInheritable Class CotisationArticleUpdatedEventArgs
    Inherits EventArgs


#Region " Properties "
    Public ReadOnly Property CurrentCotisationArticle() As CotisationArticle
        Get
            Return Me._CurrentCotisationArticle
        End Get
    End Property
    Private _CurrentCotisationArticle As CotisationArticle


    Public ReadOnly Property Action() As CBCore.ActionRealiseSurObjet
        Get
            Return Me._Action
        End Get
    End Property
    Private _Action As CBCore.ActionRealiseSurObjet
#End Region

#Region " Constructors "
    Public Sub New(ByVal current As CotisationArticle, ByVal action As CBCore.ActionRealiseSurObjet)
        MyBase.New()
        Me._CurrentCotisationArticle = current
        Me._Action = action
    End Sub
#End Region

End Class
#End Region

End Namespace
