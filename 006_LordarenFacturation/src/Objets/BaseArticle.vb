' Each invoice article (a line item) gets its gross, discount and net amounts from a linked
' tariff, a quantity and a discount rate, and a per-article CVO breakdown is built from those
' results. Changing the quantity, tariff, tariff code, discount rate or parent elements reruns
' CalculMontant, which rebuilds the three Montant values and drops the cached BilanCvoArticle so
' that it is rebuilt from the new amounts. The parent piece's creation date and piece type decide
' between exact and rounded arithmetic through GetModeArrondi, so SetParentElements must be called
' before the amounts reflect the parent. The fast serializer writes the fields in one fixed
' sequence, and the reader must read them back in that same sequence. Equality compares the
' runtime type and a non-zero primary key, and the + operator merges two articles that share the
' same tariff.
#Region " Imports "

Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions

#End Region

Namespace Objets

    ''' <summary>
    ''' Abstract base for article rows. It stores the tariff, quantity and discount rate, keeps
    ''' computed unit and total amounts, and exposes the ITotauxCvo totals by delegating them to a
    ''' lazily built inner BilanCvoArticle.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseArticle : Inherits SqlServerUpdatableDataEntity
        Implements ITotauxCvo

        ''' <summary>
        ''' Constructeur de nouvel objet
        ''' </summary>
        ''' <param name="tParentType">Parent types</param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal tParentType As Type)

            ' The parent type is kept so that the + operator can create a new instance of the same
            ' concrete article type and refuse to merge articles of different types.
            Me._ParentType = tParentType

            ' Initialization
            Me._Brut = New Montant
            ' Empty Montant objects are created so that the Libelle properties can format amounts
            ' before CalculMontant has run, for example on an article with no tariff.
            Me._Remise = New Montant
            Me._Net = New Montant

        End Sub

        ''' <summary>
        ''' Constructor used when loading from a DataRow. The Montant fields are not created here.
        ''' They are assigned by CalculMontant, which FillEntityFromDataRow calls as its last step.
        ''' </summary>
        Protected Sub New(ByVal tParentType As System.Type, ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

            MyBase.New(dRow, rowPosition)

            ' The parent type is set after the base constructor returns, so it is not available to
            ' any code that the base constructor runs.
            Me._ParentType = tParentType

        End Sub

#Region " Remoting "

        ''' <summary>
        ''' Deserialization constructor for standard .NET serialization. It only defers to the base
        ''' class, and the article's own fields come back through InternalDeserializeOwnedData.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.New(info, context)

        End Sub

        ''' <summary>
        ''' Adds nothing to the base data. The article fields travel through the fast serializer
        ''' overrides in the next region.
        ''' </summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region " Serialization rapide "

        ''' <summary>
        ''' The base content is written first and this class's fields after it.
        ''' InternalDeserializeOwnedData reads them back in that order, so any field added here must
        ''' be added in the same position on both sides.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' Serialise the parent content
            MyBase.InternalSerializeOwnedData(writer, context)

            ' ... then me!
            writer.WriteOptimized(Me.InternalParentCode)
            ' The parent date and piece type are persisted because ModeArrondiArticle depends on
            ' them. Without them a deserialized article would compute its rounding mode from
            ' default values.
            writer.WriteOptimized(Me._ParentDtCreation)
            writer.WriteOptimized(Me._ParentTypePiece)
            writer.WriteOptimized(Me._NbElements)
            writer.WriteOptimized(Me._CdTarifArticle)
            ' Tariff and Montant values go through WriteObject, and scalars through
            ' WriteOptimized. The reader mirrors each call with the matching ReadObject or
            ' ReadOptimized method of the same type.
            writer.WriteObject(Me._TarifArticle)
            writer.WriteOptimized(Me._Observations)
            writer.WriteOptimized(Me._MontantUnitBrutHT)
            writer.WriteObject(Me._Brut)
            writer.WriteOptimized(Me._MontantUnitRemiseHT)
            writer.WriteObject(Me._Remise)
            writer.WriteOptimized(Me._MontantUnitTotalHT)
            writer.WriteObject(Me._Net)
            ' The parent type itself is serialized so that the + operator still works on a
            ' deserialized article.
            writer.WriteOptimized(Me._ParentType)
            writer.WriteOptimized(Me._TauxRemise)

        End Sub

        ''' <summary>
        ''' Restores the fields in exactly the order InternalSerializeOwnedData wrote them. A
        ''' mismatch would shift every later value and make the casts or reads fail.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            ' Deserialise the parent content
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' ... then me!
            With reader
                ' InternalParentCode is read through its property, matching the writer, which also
                ' used the property.
                Me.InternalParentCode = .ReadOptimizedInt32()
                Me._ParentDtCreation = .ReadOptimizedDateTime()
                Me._ParentTypePiece = .ReadOptimizedString()
                Me._NbElements = .ReadOptimizedDecimal()
                Me._CdTarifArticle = .ReadOptimizedInt32()
                ' DirectCast expects the stored object to be a TarifArticle (or Nothing). Any
                ' other type raises InvalidCastException.
                Me._TarifArticle = DirectCast(.ReadObject(), TarifArticle)
                Me._Observations = .ReadOptimizedString()
                Me._MontantUnitBrutHT = .ReadOptimizedDecimal()
                Me._Brut = DirectCast(.ReadObject(), Montant)
                Me._MontantUnitRemiseHT = .ReadOptimizedDecimal()
                Me._Remise = DirectCast(.ReadObject(), Montant)
                Me._MontantUnitTotalHT = .ReadOptimizedDecimal()
                Me._Net = DirectCast(.ReadObject(), Montant)
                ' The last two reads, the type and the discount rate, must remain last to match
                ' the writer.
                Me._ParentType = .ReadOptimizedType()
                ' The CVO breakdown is not serialized because its field is NonSerialized. The
                ' reset that follows forces BilanCvo to rebuild it from the restored Net amounts
                ' on first access.
                Me._TauxRemise = .ReadOptimizedDecimal()
            End With

            ' Réinitialisation du bilan CVO
            Me._BilanCvo = Nothing

        End Sub

#End Region

#Region " Implémentation de ITotaux "

        ''' <summary>
        ''' Every ITotauxCvo member of the article forwards to BilanCvo, so each call creates the
        ''' breakdown on demand if it has been dropped.
        ''' </summary>
        Public ReadOnly Property HasCvo() As Boolean Implements ITotauxCvo.HasCvo
            Get
                Return Me.BilanCvo.HasCvo
            End Get
        End Property
        Public ReadOnly Property CvoBovin() As MontantCvo Implements ITotauxCvo.CvoBovin
            Get
                Return Me.BilanCvo.CvoBovin
            End Get
        End Property
        Public ReadOnly Property CvoForfaitBovin() As MontantCvo Implements ITotauxCvo.CvoForfaitBovin
            Get
                Return Me.BilanCvo.CvoForfaitBovin
            End Get
        End Property
        Public ReadOnly Property CvoOvin() As MontantCvo Implements ITotauxCvo.CvoOvin
            Get
                Return Me.BilanCvo.CvoOvin
            End Get
        End Property
        Public ReadOnly Property CvoCaprin() As MontantCvo Implements ITotauxCvo.CvoCaprin
            Get
                Return Me.BilanCvo.CvoCaprin
            End Get
        End Property
        Public ReadOnly Property CvoOvinCaprin() As MontantCvo Implements ITotauxCvo.CvoOvinCaprin
            Get
                Return Me.BilanCvo.CvoOvinCaprin
            End Get
        End Property
        Public ReadOnly Property CvoForfaitOC() As MontantCvo Implements ITotauxCvo.CvoForfaitOC
            Get
                Return Me.BilanCvo.CvoForfaitOC
            End Get
        End Property
        Public ReadOnly Property CvoEquin() As MontantCvo Implements ITotauxCvo.CvoEquin
            Get
                Return Me.BilanCvo.CvoEquin
            End Get
        End Property
        Public ReadOnly Property CvoVolaille() As MontantCvo Implements ITotauxCvo.CvoVolaille
            Get
                Return Me.BilanCvo.CvoVolaille
            End Get
        End Property
        ''' <summary>
        ''' CvoTotal holds the whole net amount of the article when its tariff has a CVO type.
        ''' Otherwise it is an empty MontantCvo.
        ''' </summary>
        Public ReadOnly Property CvoTotal() As MontantCvo Implements ITotauxCvo.CvoTotal
            Get
                Return Me.BilanCvo.CvoTotal
            End Get
        End Property
        Public ReadOnly Property CvoNombreEspeces() As Integer Implements ITotauxCvo.CvoNombreEspeces
            Get
                Return Me.BilanCvo.CvoNombreEspeces
            End Get
        End Property
        Public ReadOnly Property EspeceDictionary() As EspeceCvoDictionary Implements ITotauxCvo.EspeceDictionary
            Get
                Return Me.BilanCvo.EspeceDictionary
            End Get
        End Property

#End Region

#Region " Validation "

        ''' <summary>
        ''' Base validation runs first. Only one missing item is reported per call: the first failed
        ''' check shows a warning, marks the entity as not validated and returns.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)

            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnValidating(e)

            ' The tariff is checked before the parent code, so an article that lacks both reports
            ' only the missing tariff.
            If Me._TarifArticle Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "La tarification de l'article est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Zero means no parent piece is attached. The + operator always produces articles in
            ' this state.
            If Me.InternalParentCode = 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "Le code de l'élément parent rattachée est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

        End Sub

#End Region

#Region " Remplissage de données "

        ''' <summary>
        ''' The row must have the columns NbElement, CdTarifArticle, Observations and TauxRemise.
        ''' NbElement, CdTarifArticle and TauxRemise are converted without a null check, so a DBNull
        ''' in any of them makes the conversion throw.
        ''' </summary>
        Protected Overloads Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' Fields are assigned directly rather than through the setters. This avoids a change
            ' notification and a recalculation for every column; CalculMontant runs once at the
            ' end.
            Me._NbElements = CDec(dRow.Item("NbElement"))

            ' Remplissage du Tarif Article
            Me._CdTarifArticle = CInt(dRow.Item("CdTarifArticle"))
            ' The tariff object is looked up from its code at load time. If the lookup returns
            ' Nothing, CalculMontant later zeroes all amounts.
            Me._TarifArticle = TarifArticle.GetTarifArticle(Me._CdTarifArticle)

            ' A null Observations column becomes an empty string, so the field never holds Nothing
            ' after loading.
            Me._Observations = CStr(If(dRow.IsNull("Observations"), String.Empty, dRow.Item("Observations").ToString))

            Me._TauxRemise = CDec(dRow.Item("TauxRemise"))

            ' The parent date and type are not read from the row. The rounding mode used here
            ' comes from whatever parent values the article already holds, and SetParentElements
            ' recomputes later.
            Call CalculMontant()

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The business identity is the primary key formatted as an invariant number, through
        ''' IdArticle.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me.IdArticle.ToNumberInvariantString()
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de l'article
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Friend ReadOnly Property Type() As Type
            Get
                ' Returns the type passed to the constructor, which is not necessarily the
                ' article's own runtime type.
                Return Me._ParentType
            End Get
        End Property

        ''' <summary>
        ''' Code of the parent piece. Validation rejects 0, and the + operator sets it to 0.
        ''' </summary>
        Protected Friend Property InternalParentCode() As Integer
            Get
                Return Me._InternalParentCode
            End Get
            Set(ByVal value As Integer)
                Me._InternalParentCode = value
            End Set
        End Property

        Protected ReadOnly Property ParentDateCreation() As Date
            Get
                Return Me._ParentDtCreation
            End Get
        End Property

        Protected ReadOnly Property ParentTypePiece() As String
            Get
                Return Me._ParentTypePiece
            End Get
        End Property

        ''' <summary>
        ''' The result is evaluated on every access, so a change of parent date or piece type
        ''' through SetParentElements takes effect at the next CalculMontant.
        ''' </summary>
        Private ReadOnly Property ModeArrondiArticle() As ModeArrondiArticle
            Get
                ' ... donne le mode d'arrondi des articles (calcul du exact ou de l'arrondi)
                Return Lordaren.Facturation.Objets.BaseArticle.GetModeArrondi(Me._ParentDtCreation, Me._ParentTypePiece)
            End Get
        End Property

        ''' <summary>
        ''' Built lazily from the article's current tariff and Net amounts. CalculMontant and
        ''' deserialization set the field back to Nothing, so the snapshot never outlives the
        ''' amounts it was taken from.
        ''' </summary>
        Public ReadOnly Property BilanCvo() As ITotauxCvo
            Get
                ' BilanCvoArticle copies values in its constructor. Because of that, it is rebuilt
                ' only when the cache has been cleared.
                If Me._BilanCvo Is Nothing Then
                    Me._BilanCvo = New BilanCvoArticle(Me)
                End If
                Return Me._BilanCvo
            End Get
        End Property

        ''' <summary>
        ''' CInt of the database key, so it fails if the base key value cannot be converted to an
        ''' Integer.
        ''' </summary>
        Public ReadOnly Property IdArticle() As Integer
            Get
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

        Public Property NombreElement() As Decimal
            Get
                Return Me._NbElements
            End Get
            Set(ByVal value As Decimal)
                ' Equal values return early, which avoids change events and a needless
                ' recalculation.
                If Object.Equals(Me._NbElements, value) Then Exit Property
                ' NombreElementAvecDecimales is announced together with NombreElement because it
                ' is derived from the same field.
                MyBase.OnPropertyChanging("NombreElement", "NombreElementAvecDecimales")
                Me._NbElements = value
                MyBase.OnPropertyChanged("NombreElement", "NombreElementAvecDecimales")
                ' The quantity feeds every total, so the amounts are recalculated after the change
                ' notification.
                Me.CalculMontant()
            End Set
        End Property

        Public ReadOnly Property NombreElementAvecDecimales() As Boolean
            Get
                ' The fractional part compared with zero. For 2.5, floor is 2 and the difference
                ' is 0.5, giving True. For -2.5, floor is -3 and the difference is again 0.5,
                ' giving True. For 3.0 the result is False.
                Return 0 <> Me._NbElements - Decimal.Floor(Me._NbElements)
            End Get
        End Property

        Public Property TarifArticle() As TarifArticle
            Get
                Return Me._TarifArticle
            End Get
            Set(ByVal value As TarifArticle)
                ' Object.Equals defers to TarifArticle's own Equals, so a tariff judged equal to
                ' the current one causes no change.
                If Object.Equals(Me._TarifArticle, value) Then Exit Property
                ' Each Tariff-prefixed read-only property derives from the tariff, so bound views
                ' are told that all of them change together.
                MyBase.OnPropertyChanging("TarifArticle", "TarifArticleMontantUnitHT", "TarifArticleTauxTva", "TarifArticleCodeTva", "TarifArticleTypeSecteurTva", "TarifArticleCodeIdSecteurTva", "TarifArticleLibelle", "TarifArticleCodeCatRefComplet", "TarifArticleRemisable", "HasTarifArticle")
                Me._TarifArticle = value
                ' Keeps the stored code in step with the object, using 0 when the tariff is
                ' cleared.
                Me._CdTarifArticle = If(Me._TarifArticle Is Nothing, 0, value.IdTarifArticle)
                MyBase.OnPropertyChanged("TarifArticle", "TarifArticleMontantUnitHT", "TarifArticleTauxTva", "TarifArticleCodeTva", "TarifArticleTypeSecteurTva", "TarifArticleCodeIdSecteurTva", "TarifArticleLibelle", "TarifArticleCodeCatRefComplet", "TarifArticleRemisable", "HasTarifArticle")
                Call CalculMontant()
            End Set
        End Property

        Public Property CodeTarifArticle() As Integer
            Get
                Return Me._CdTarifArticle
            End Get
            Set(ByVal value As Integer)
                If Object.Equals(Me._CdTarifArticle, value) Then Exit Property
                MyBase.OnPropertyChanging("TarifArticle", "TarifArticleMontantUnitHT", "TarifArticleTauxTva", "TarifArticleCodeTva", "TarifArticleTypeSecteurTva", "TarifArticleCodeIdSecteurTva", "TarifArticleLibelle", "TarifArticleCodeCatRefComplet", "TarifArticleRefTypeSpecial", "TarifArticleRemisable", "HasTarifArticle")
                ' Setting the code looks up the tariff, so the code and the object always describe
                ' the same tariff.
                Me._TarifArticle = TarifArticle.GetTarifArticle(value)
                ' An unknown code (lookup returns Nothing) is stored as 0, not as the requested
                ' value.
                Me._CdTarifArticle = If(Me._TarifArticle Is Nothing, 0, value)
                MyBase.OnPropertyChanged("TarifArticle", "TarifArticleMontantUnitHT", "TarifArticleTauxTva", "TarifArticleCodeTva", "TarifArticleTypeSecteurTva", "TarifArticleCodeIdSecteurTva", "TarifArticleLibelle", "TarifArticleCodeCatRefComplet", "TarifArticleRefTypeSpecial", "TarifArticleRemisable", "HasTarifArticle")
                Call CalculMontant()
            End Set
        End Property

        Public Property Observations() As String
            Get
                ' Lazily turns Nothing into an empty string, so readers never receive Nothing.
                If Me._Observations Is Nothing Then Me._Observations = String.Empty
                Return Me._Observations
            End Get
            Set(ByVal value As String)
                ' Unlike the other setters, this one does not call CalculMontant, because
                ' observations do not affect any amount.
                If Object.Equals(Me._Observations, value) Then Exit Property
                MyBase.OnPropertyChanging("Observations")
                Me._Observations = value
                MyBase.OnPropertyChanged("Observations")
            End Set
        End Property

        ''' <summary>
        ''' Discount rate applied as a fraction of the unit price: 0.1 takes 10% off. It is used
        ''' only when the tariff is remisable and the rate is above zero.
        ''' </summary>
        Public Property TauxRemise() As Decimal
            Get
                Return Me._TauxRemise
            End Get
            Set(ByVal value As Decimal)
                If Object.Equals(Me._TauxRemise, value) Then Exit Property
                MyBase.OnPropertyChanging("TauxRemise")
                Me._TauxRemise = value
                MyBase.OnPropertyChanged("TauxRemise")
                ' Changing the rate can switch the discount on or off, so all totals are
                ' recomputed.
                CalculMontant()
            End Set
        End Property

        ''' <summary>
        ''' Unit gross price before tax, copied from the tariff by CalculMontant. It is 0 when there
        ''' is no tariff.
        ''' </summary>
        Public ReadOnly Property MontantUnitBrutHT() As Decimal
            Get
                Return Me._MontantUnitBrutHT
            End Get
        End Property
        ''' <summary>
        ''' The Montant object is replaced on every CalculMontant call. A caller that holds a
        ''' reference keeps the old values.
        ''' </summary>
        Public ReadOnly Property Brut() As Montant
            Get
                Return Me._Brut
            End Get
        End Property
        ''' <summary>
        ''' Display string of the gross amount before tax, with two decimals. The Tva and Ttc
        ''' variants that follow format the other two parts of the same Montant.
        ''' </summary>
        Public ReadOnly Property LibelleBrutHT() As String
            Get
                Return Me._Brut.HT.ToCurrencyString(2)
            End Get
        End Property
        Public ReadOnly Property LibelleBrutTva() As String
            Get
                Return Me._Brut.Tva.ToCurrencyString(2)
            End Get
        End Property
        Public ReadOnly Property LibelleBrutTtc() As String
            Get
                Return Me._Brut.Ttc.ToCurrencyString(2)
            End Get
        End Property

        ''' <summary>
        ''' Unit discount before tax. It is 0 when the tariff is not remisable or the rate is not
        ''' positive.
        ''' </summary>
        Public ReadOnly Property MontantUnitRemiseHT() As Decimal
            Get
                Return Me._MontantUnitRemiseHT
            End Get
        End Property
        Public ReadOnly Property Remise() As Montant
            Get
                Return Me._Remise
            End Get
        End Property
        Public ReadOnly Property LibelleRemiseHT() As String
            Get
                Return Me._Remise.HT.ToCurrencyString(2)
            End Get
        End Property
        Public ReadOnly Property LibelleRemiseTva() As String
            Get
                Return Me._Remise.Tva.ToCurrencyString(2)
            End Get
        End Property
        Public ReadOnly Property LibelleRemiseTtc() As String
            Get
                Return Me._Remise.Ttc.ToCurrencyString(2)
            End Get
        End Property

        ''' <summary>
        ''' Unit net price before tax. In rounded mode it is rounded to three decimals.
        ''' </summary>
        Public ReadOnly Property MontantUnitTotalHT() As Decimal
            Get
                Return Me._MontantUnitTotalHT
            End Get
        End Property
        ''' <summary>
        ''' Net totals are the source that BilanCvoArticle copies into the CVO amounts.
        ''' </summary>
        Public ReadOnly Property Net() As Montant
            Get
                Return Me._Net
            End Get
        End Property
        Public ReadOnly Property LibelleNetHT() As String
            Get
                Return Me._Net.HT.ToCurrencyString(2)
            End Get
        End Property
        Public ReadOnly Property LibelleNetTva() As String
            Get
                Return Me._Net.Tva.ToCurrencyString(2)
            End Get
        End Property
        Public ReadOnly Property LibelleNetTtc() As String
            Get
                Return Me._Net.Ttc.ToCurrencyString(2)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le montant HT de l'article tarif
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TarifArticleMontantUnitHT() As Decimal
            Get
                ' Each Tariff-prefixed accessor returns a neutral value (0, False or an empty
                ' string) when no tariff is set, so grid bindings never hit a null reference.
                Return If(Me._TarifArticle IsNot Nothing, Me._TarifArticle.MontantUnitHT, 0)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le taux de TVA
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TarifArticleTauxTva() As Decimal
            Get
                Return If(Me._TarifArticle IsNot Nothing, Me._TarifArticle.TauxTva, 0)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le code TVA
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TarifArticleCodeTva() As String
            Get
                Return If(Me._TarifArticle IsNot Nothing, Me._TarifArticle.CodeTva, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de secteur de TVA
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TarifArticleTypeSecteurTva() As String
            Get
                Return If(Me._TarifArticle IsNot Nothing, Me._TarifArticle.TypeSecteurTva, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le code numérique du secteur de TVA
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TarifArticleCodeIdSecteurTva() As Integer
            Get
                Return If(Me._TarifArticle IsNot Nothing, Me._TarifArticle.CodeIdSecteurTva, 0)
            End Get
        End Property


        ''' <summary>
        ''' Retourne le libellé de l'article tarif
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' N.B. Cette propriété permet de tester si un 'TarifArticle' est affecté dans la collection 'Articles'
        '''      les formulaires avec DataGridView de Saisie
        ''' </remarks>
        Public ReadOnly Property TarifArticleLibelle() As String
            Get
                Return If(Me._TarifArticle IsNot Nothing, Me._TarifArticle.Libelle, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Retourn ele code de la catégrie complet.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TarifArticleCodeCatRefComplet() As String
            Get
                Return If(Me._TarifArticle IsNot Nothing, Me._TarifArticle.CodeCatRefComplet, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type spécial.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TarifArticleRefTypeSpecial() As String
            Get
                ' This string is compared with the CVO type constants in BilanCvoArticle and with
                ' "CVOV" in DonneChaineArticle.
                Return If(Me._TarifArticle IsNot Nothing, Me._TarifArticle.TypeSpecial, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Retourne True uniquement si le TarifArticle est remisable.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TarifArticleRemisable() As Boolean
            Get
                ' False when there is no tariff, so CalculMontant's discount branches apply only
                ' to a set, remisable tariff.
                Return (Me.TarifArticle IsNot Nothing AndAlso Me.TarifArticle.Remisable)
            End Get
        End Property

        ''' <summary>
        ''' Retourne True si un 'TarifArticle' est défini, sinon il retourne False.
        ''' </summary>
        ''' <value></value>
        ''' <returns>
        ''' True si un 'TarifArticle' est défini, sinon il retourne False.
        ''' </returns>
        ''' <remarks>
        ''' N.B. Cette propriété permet de tester si un 'TarifArticle' est affecté dans la collection 'Articles'
        '''      pour les formulaires avec DataGridView de Suppression ou de Sortie
        ''' </remarks>
        Public ReadOnly Property HasTarifArticle() As Boolean
            Get
                ' Goes through the TarifArticle property, which returns the same field.
                Return (Me.TarifArticle IsNot Nothing)
            End Get
        End Property

        ''' <summary>
        ''' Parent date and piece type are inputs of GetModeArrondi. Until SetParentElements is
        ''' called they hold their default values.
        ''' </summary>
        Private _ParentDtCreation As Date
        Private _ParentTypePiece As String

        ''' <summary>
        ''' Quantity, which may be fractional. See NombreElementAvecDecimales.
        ''' </summary>
        Private _NbElements As Decimal
        Private _CdTarifArticle As Integer
        Private _TarifArticle As TarifArticle
        Private _Observations As String

        ''' <summary>
        ''' Computed results. Only CalculMontant writes them, apart from the initial values set by
        ''' the constructor and by deserialization.
        ''' </summary>
        Private _MontantUnitBrutHT As Decimal
        Private _Brut As Montant
        Private _MontantUnitRemiseHT As Decimal
        Private _Remise As Montant
        Private _MontantUnitTotalHT As Decimal
        Private _Net As Montant

        ''' <summary>
        ''' Type used by the + operator to check compatibility and to create the merged instance.
        ''' </summary>
        Private _ParentType As Type

        Private _TauxRemise As Decimal

        ''' <summary>
        ''' Cache of the CVO breakdown. It is excluded from serialization and cleared whenever
        ''' amounts are recomputed.
        ''' </summary>
        <NonSerialized()> _
        Private _BilanCvo As BilanCvoArticle
        ''' <summary>
        ''' Backing field of InternalParentCode. It is 0 until a parent is attached.
        ''' </summary>
        Private _InternalParentCode As Integer

#End Region

        ''' <summary>
        ''' Met à jour les paramètres nécessaires au calcul de montant.
        ''' Pour permettre le lien avec les colonnes parent pour les DataGridView
        ''' </summary>
        ''' <param name="dtCreation">Date de création</param>
        ''' <param name="typePiece">Type pour le calcul</param>
        ''' <remarks></remarks>
        Protected Friend Overridable Sub SetParentElements(ByVal dtCreation As Date, ByVal typePiece As String)
            ' Both parent values are stored before recalculating, because ModeArrondiArticle reads
            ' them during CalculMontant.
            Me._ParentDtCreation = dtCreation
            Me._ParentTypePiece = typePiece

            ' Recalculating here lets an article follow a change of date or piece type on its
            ' parent, for example when the parent's grid columns are edited.
            Call CalculMontant()
        End Sub

        ''' <summary>
        ''' Calcul du prix total
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Sub CalculMontant()

            ' Every amount-related property is announced as changing before it is touched, and as
            ' changed at the end, so bindings refresh as a single group.
            MyBase.OnPropertyChanging("MontantUnitBrutHT", "Brut", "LibelleBrutHT", "LibelleBrutTva", "LibelleBrutTtc", _
                                      "MontantUnitRemiseHT", "Remise", "LibelleRemiseHT", "LibelleRemiseTva", "LibelleRemiseTtc", _
                                      "MontantUnitTotalHT", "Net", "LibelleNetHT", "LibelleNetTva", "LibelleNetTtc")

            ' The CVO properties are announced too, since they all read from the breakdown that
            ' this method discards.
            MyBase.OnPropertyChanging("HasCvo", "CvoBovin", "CvoForfaitBovin", "CvoOvin", "CvoCaprin", _
                                      "CvoForfaitOC", "CvoOvinCaprin", "CvoEquin", "CvoVolaille", "CvoTotal", "CvoNombreEspeces")

            ' With a tariff, the amounts are computed. Without one, all of them are zeroed in the
            ' Else branch.
            If Me._TarifArticle IsNot Nothing Then

                ' Initialisation redondante... je sais :-)
                Me._BilanCvo = Nothing
                ' Fresh Montant objects are created so that values left from a previous
                ' calculation never leak into the new totals. The unit discount is reset because
                ' it is only assigned in the remisable case.
                Me._Brut = New Montant
                Me._Remise = New Montant
                Me._MontantUnitRemiseHT = 0
                Me._Net = New Montant

                ' Exact mode keeps full decimal precision. Rounded mode rounds each amount half
                ' away from zero. Which one applies depends on the parent date and piece type.
                If Me.ModeArrondiArticle = Objets.ModeArrondiArticle.Exact Then

                    ' Calcul du montant brut
                    Me._MontantUnitBrutHT = Me._TarifArticle.MontantUnitHT
                    ' Unit price times quantity, unrounded. With a unit price of 1.2345 and a
                    ' quantity of 3, the gross before tax is 3.7035.
                    Me._Brut.HT = Me.MontantUnitBrutHT * Me._NbElements
                    Me._Brut.AppliqueTva(Me.TarifArticle.TauxTva)

                    ' Calcul du montant de remise éventuelle
                    If Me._TarifArticle.Remisable And Me._TauxRemise > 0 Then
                        ' The unit discount is the tariff unit price times the rate. With 1.2345
                        ' and 0.1 it is 0.12345, and its total for 3 elements is 0.37035.
                        Me._MontantUnitRemiseHT = Me.TarifArticle.MontantUnitHT * Me._TauxRemise
                        Me._Remise.HT = Me._MontantUnitRemiseHT * Me._NbElements
                        Me._Remise.AppliqueTva(Me.TarifArticle.TauxTva)
                    End If

                    ' Calcul du montant net HT (et donc TTC)
                    Me._MontantUnitTotalHT = Me._MontantUnitBrutHT - Me._MontantUnitRemiseHT
                    ' In exact mode the net amounts are the gross amounts minus the discount, part
                    ' by part, for before-tax, tax and after-tax values.
                    Me._Net.HT = Me._Brut.HT - Me._Remise.HT
                    Me._Net.Tva = Me._Brut.Tva - Me._Remise.Tva
                    Me._Net.Ttc = Me._Brut.Ttc - Me._Remise.Ttc

                Else

                    ' Rounded mode, traced with unit 1.2345, quantity 3 and TVA rate 0.2. The
                    ' gross before tax rounds 3.7035 to 3.70, the tax is 3.70 × 0.2 = 0.74, and
                    ' the total with tax is 4.44.
                    Me._MontantUnitBrutHT = Me._TarifArticle.MontantUnitHT
                    Me._Brut.HT = Math.Round(Me._MontantUnitBrutHT * Me._NbElements, 2, MidpointRounding.AwayFromZero)
                    Me._Brut.Tva = Math.Round(Me._Brut.HT * Me.TarifArticle.TauxTva, 2, MidpointRounding.AwayFromZero)
                    Me._Brut.Ttc = Math.Round(Me._Brut.HT + Me._Brut.Tva, 2, MidpointRounding.AwayFromZero)

                    If Me._TarifArticle.Remisable And Me._TauxRemise > 0 Then
                        ' The unit discount is rounded to three decimals before it is multiplied.
                        ' 1.2345 × 0.1 = 0.12345 becomes 0.123, which gives 0.369, rounded to a
                        ' discount total before tax of 0.37.
                        Me._MontantUnitRemiseHT = Math.Round(Me.TarifArticle.MontantUnitHT * Me._TauxRemise, 3, MidpointRounding.AwayFromZero)
                        Me._Remise.HT = Math.Round(Me._MontantUnitRemiseHT * Me._NbElements, 2, MidpointRounding.AwayFromZero)
                        Me._Remise.Tva = Math.Round(Me._Remise.HT * Me.TarifArticle.TauxTva, 2, MidpointRounding.AwayFromZero)
                        Me._Remise.Ttc = Math.Round(Me._Remise.HT + Me._Remise.Tva, 2, MidpointRounding.AwayFromZero)
                    End If

                    ' The net unit price is computed on its own from the tariff price, not as
                    ' gross minus discount. 1.2345 × (1 − 0.1) = 1.11105 rounds to 1.111. A zero
                    ' or non-remisable rate gives a factor of 1.
                    Me._MontantUnitTotalHT = Math.Round(Me._TarifArticle.MontantUnitHT * (1 - If(Me._TarifArticle.Remisable And Me._TauxRemise > 0, Me._TauxRemise, 0D)), 3, MidpointRounding.AwayFromZero)
                    ' The net totals derive from the rounded net unit price. 1.111 × 3 = 3.333
                    ' gives 3.33 before tax, then 0.67 tax and 4.00 with tax.
                    Me._Net.HT = Math.Round(Me._MontantUnitTotalHT * Me._NbElements, 2, MidpointRounding.AwayFromZero)
                    Me._Net.Tva = Math.Round(Me._Net.HT * Me.TarifArticle.TauxTva, 2, MidpointRounding.AwayFromZero)
                    Me._Net.Ttc = Math.Round(Me._Net.HT + Me._Net.Tva, 2, MidpointRounding.AwayFromZero)

                End If

            Else

                ' Without a tariff every amount becomes zero and the CVO cache is dropped, so
                ' HasCvo is computed from a tariff-less article.
                Me._BilanCvo = Nothing
                Me._MontantUnitBrutHT = 0
                Me._Brut = New Montant

                Me._MontantUnitRemiseHT = 0
                Me._Remise = New Montant

                Me._MontantUnitTotalHT = 0
                Me._Net = New Montant

            End If

            ' The changed notifications use the KeepDatastate variant, unlike the plain
            ' OnPropertyChanged used by the setters.
            MyBase.OnPropertyChangedWithKeepDatastate("MontantUnitBrutHT", "Brut", "LibelleBrutHT", "LibelleBrutTva", "LibelleBrutTtc", _
                                                      "MontantUnitRemiseHT", "Remise", "LibelleRemiseHT", "LibelleRemiseTva", "LibelleRemiseTtc", _
                                                      "MontantUnitTotalHT", "Net", "LibelleNetHT", "LibelleNetTva", "LibelleNetTtc")

            MyBase.OnPropertyChangedWithKeepDatastate("HasCvo", "CvoBovin", "CvoForfaitBovin", "CvoOvin", "CvoCaprin", _
                                                      "CvoForfaitOC", "CvoOvinCaprin", "CvoEquin", "CvoVolaille", "CvoTotal", "CvoNombreEspeces")

        End Sub

#Region " Article label "

        ''' <summary>
        ''' Builds a one-line description of the article in the chosen format. Undefined or unknown
        ''' formats give the fixed text "- ERROR -".
        ''' </summary>
        Public Function DonneChaineArticle(ByVal typeChaine As TypeChaineArticle) As String

            ' ... donne les informations de l'article fonction du paramètre typeChaine
            Dim Return_ChaineArticle As String
            Dim NbElement As String
            Dim MontantUnit As String
            Dim TauxTva As String

            ' For the "CVOV" special type the quantity is shown multiplied by 1000 with no
            ' decimals, so 0.125 is displayed as 125. Other types show two decimals.
            If Me.TarifArticleRefTypeSpecial = "CVOV" Then
                NbElement = (Me._NbElements * 1000).ToNumberString(0)
            Else
                NbElement = Me._NbElements.ToNumberString(2)
            End If
            ' The unit price and TVA rate come from the tariff accessors, so an article without a
            ' tariff shows zero values and an empty label.
            MontantUnit = Me.TarifArticleMontantUnitHT.ToCurrencyString(2)
            TauxTva = Me.TarifArticleTauxTva.ToPourcentString(2)

            ' NbElement, MontantUnit and TauxTva are computed before the Select, even for the
            ' error cases.
            Select Case typeChaine

                Case TypeChaineArticle.QuantiteLibellePrixTotauxAvecTva

                    ' Full form: quantity, label, unit price, net before tax, net tax, TVA rate
                    ' and net with tax, taken from the Libelle properties of Net.
                    Return_ChaineArticle = "{0} {1} x {2} = {3} HT + {4} TVA ({5}) = {6} TTC".ToFormat(NbElement, Me.TarifArticleLibelle, MontantUnit, Me.LibelleNetHT, Me.LibelleNetTva, TauxTva, Me.LibelleNetTtc)

                Case TypeChaineArticle.QuantiteLibellePrixTotauxSansTva

                    ' Short form that shows only the net amount with tax after the unit price.
                    Return_ChaineArticle = "{0} {1} x {2} = {3}".ToFormat(NbElement, Me.TarifArticleLibelle, MontantUnit, Me.LibelleNetTtc)

                ' NonDefini is handled explicitly, but it produces the same text as any unexpected
                ' value.
                Case TypeChaineArticle.NonDefini

                    Return_ChaineArticle = "- ERROR -"

                Case Else

                    Return_ChaineArticle = "- ERROR -"

            End Select

            Return Return_ChaineArticle

        End Function

#End Region

#Region " Classe de calcul interne du bilan CVO pour un article facturé donné "

        ''' <summary>
        ''' L'implémentation de la classe 'BilanCvoArticle' est interne
        ''' </summary>
        ''' <remarks></remarks>
        Private NotInheritable Class BilanCvoArticle
            Inherits Object
            Implements ITotauxCvo

            ''' <summary>
            ''' Constantes des types de CVO
            ''' </summary>
            ''' <remarks></remarks>
            Private Const _CVO_BOVINS As String = "CVOB"
            ''' <summary>
            ''' Each constant is compared with the tariff's special type. Any other special type
            ''' means the article carries no CVO.
            ''' </summary>
            Private Const _CVO_FORFAIT_BOVINS As String = "CVBF"
            Private Const _CVO_OVINS As String = "CVOO"
            Private Const _CVO_CAPRINS As String = "CVOC"
            Private Const _CVO_FORFAIT_OC As String = "CVOF"
            Private Const _CVO_EQUINS As String = "CVOE"
            Private Const _CVO_VOLAILLES As String = "CVOV"

            ''' <summary>
            ''' Identifiant de l'article.
            '''  - référence ultime de l'article.
            ''' </summary>
            ''' <remarks></remarks>
            Private ReadOnly _IdArticle As Integer

            ''' <summary>
            ''' Indicateur 'Has Cvo' pour l'article.
            ''' </summary>
            ''' <remarks>
            ''' Par défaut, la valeur est 'False'.
            ''' </remarks>
            Private _HasCvo As Boolean

            ' Espèces CVO...
            Private _CvoTotal As MontantCvo

            ' Type de CVO...
            Private _TypeCvo As String

            ''' <summary>
            ''' Constructeur normal.
            ''' </summary>
            ''' <param name="art">Article</param>
            ''' <remarks>
            ''' </remarks>
            Public Sub New(ByVal art As BaseArticle)

                ' The constructor takes a snapshot of the article's type and net amounts at
                ' construction, and later changes to the article are not seen. BaseArticle
                ' compensates by discarding the instance whenever its amounts are recomputed.
                If art Is Nothing Then Throw New ArgumentNullException("art")

                ' The special type of the tariff selects the species. With no tariff it is an
                ' empty string, which falls into Case Else.
                Me._TypeCvo = art.TarifArticleRefTypeSpecial

                Me._IdArticle = art.IdArticle

                Me._CvoTotal = New MontantCvo

                Select Case Me.TypeCvo
                    ' Per-head CVO types record the quantity as TotalUbe together with the
                    ' article's net amounts.
                    Case _CVO_BOVINS, _CVO_OVINS, _CVO_CAPRINS, _CVO_EQUINS, _CVO_VOLAILLES
                        Me.CvoTotal.TotalUbe = art.NombreElement
                        Me.CvoTotal.HT = art.Net.HT
                        Me.CvoTotal.Tva = art.Net.Tva
                        Me.CvoTotal.Ttc = art.Net.Ttc
                        Me._HasCvo = True
                    ' The two flat-rate types carry the net amounts but a TotalUbe of 0.
                    Case _CVO_FORFAIT_OC, _CVO_FORFAIT_BOVINS
                        Me.CvoTotal.TotalUbe = 0
                        Me.CvoTotal.HT = art.Net.HT
                        Me.CvoTotal.Tva = art.Net.Tva
                        Me.CvoTotal.Ttc = art.Net.Ttc
                        Me._HasCvo = True
                    ' No CVO: CvoTotal stays as the freshly created, empty MontantCvo.
                    Case Else
                        Me._HasCvo = False
                End Select

            End Sub

            ''' <summary>
            ''' Returns a string that represents the current object.
            ''' Retourne une chaîne networkString qui représente l'objet courant.
            ''' </summary>
            ''' <returns>
            ''' The 'String'.
            ''' </returns>
            ''' <remarks>
            ''' </remarks>
            Public Overrides Function ToString() As String

                ' Two formats: a short text when there is no CVO, otherwise the type with UBE
                ' count and amounts formatted with two decimals.
                If Not Me.HasCvo Then Return "Article id={0} - Pas de C.V.O".ToFormatInvariant(Me.IdArticle)

                Return "Article id={0} - {1} : {2:N2} UBE / {3:C2} HT / {4:C2} TVA / {5:C2} TTC".ToFormat(Me.IdArticle, Me.TypeCvo, Me.CvoTotal.TotalUbe, Me.CvoTotal.HT, Me.CvoTotal.Tva, Me.CvoTotal.Ttc)

            End Function

            ''' <summary>
            ''' Serves as a hash function for a particular type.
            ''' Sert de fonction de hachage pour ce type.
            ''' </summary>
            ''' <param name="obj">Objet à verifier</param>
            ''' <returns>
            ''' 'True' si les objets sont égaux, 'False' sinon.
            ''' </returns>
            ''' <remarks>
            ''' </remarks>
            <SuppressMessage("Microsoft.Performance", "CA1808:AvoidCallsThatBoxValueTypes")> _
            Public Overrides Function Equals(ByVal obj As Object) As Boolean

                Dim other As BilanCvoArticle = TryCast(obj, BilanCvoArticle)
                If other Is Nothing Then Return False

                ' Equal when the article id, CVO type, HasCvo flag and CvoTotal all match.
                ' CvoTotal is compared through MontantCvo's own Equals.
                Return Me._IdArticle = other._IdArticle AndAlso String.Equals(Me.TypeCvo, other.TypeCvo) AndAlso Me._HasCvo = other._HasCvo AndAlso Object.Equals(Me.CvoTotal, other.CvoTotal)

            End Function

            ''' <summary>
            ''' Serves as a hash function for a particular type.
            ''' Sert de fonction de hachage pour ce type.
            ''' </summary>
            ''' <returns>
            ''' A hash code for the current 'Object'.
            ''' </returns>
            ''' <remarks>
            ''' </remarks>
            Public Overrides Function GetHashCode() As Integer

                ' Combines the CVO type, the total and the article id, which are fields that
                ' Equals also compares.
                Return Me.TypeCvo.GetHashCode() Xor Me.CvoTotal.GetHashCode() Xor Me._IdArticle.GetHashCode()

            End Function

            ''' <summary>
            ''' ... retourne True s'il y a des CVO...
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property HasCvo() As Boolean Implements ITotauxCvo.HasCvo
                Get
                    ' True only for one of the seven CVO type constants, as set by the
                    ' constructor.
                    Return Me._HasCvo
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'Bovin'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoBovin() As MontantCvo Implements ITotauxCvo.CvoBovin
                Get
                    ' Each species accessor returns the whole total when the type matches, and a
                    ' new empty MontantCvo otherwise. At most one species property is non-empty,
                    ' apart from the combined ovine and caprine property.
                    Return If(Me.TypeCvo <> _CVO_BOVINS, New MontantCvo, Me.CvoTotal)
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'Forfait Bovin'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoForfaitBovin() As MontantCvo Implements ITotauxCvo.CvoForfaitBovin
                Get
                    Return If(Me.TypeCvo <> _CVO_FORFAIT_BOVINS, New MontantCvo, Me.CvoTotal)
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'Ovin'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoOvin() As MontantCvo Implements ITotauxCvo.CvoOvin
                Get
                    Return If(Me.TypeCvo <> _CVO_OVINS, New MontantCvo, Me.CvoTotal)
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'Caprin'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoCaprin() As MontantCvo Implements ITotauxCvo.CvoCaprin
                Get
                    Return If(Me.TypeCvo <> _CVO_CAPRINS, New MontantCvo, Me.CvoTotal)
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'ForfaitOC'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoForfaitOC() As MontantCvo Implements ITotauxCvo.CvoForfaitOC
                Get
                    Return If(Me.TypeCvo <> _CVO_FORFAIT_OC, New MontantCvo, Me.CvoTotal)
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'OvinCaprin'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoOvinCaprin() As MontantCvo Implements ITotauxCvo.CvoOvinCaprin
                Get
                    ' The combined ovine and caprine amount is the total when the type is either
                    ' ovine or caprine. For a "CVOO" article both CvoOvin and this property return
                    ' the same total.
                    Return If(Me.TypeCvo <> _CVO_OVINS And Me.TypeCvo <> _CVO_CAPRINS, New MontantCvo, Me.CvoTotal)
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'Equin'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoEquin() As MontantCvo Implements ITotauxCvo.CvoEquin
                Get
                    Return If(Me.TypeCvo <> _CVO_EQUINS, New MontantCvo, Me.CvoTotal)
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'Volaille'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoVolaille() As MontantCvo Implements ITotauxCvo.CvoVolaille
                Get
                    Return If(Me.TypeCvo <> _CVO_VOLAILLES, New MontantCvo, Me.CvoTotal)
                End Get
            End Property

            ''' <summary>
            ''' MontantCvo 'Total'
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoTotal() As MontantCvo Implements ITotauxCvo.CvoTotal
                Get
                    Return Me._CvoTotal
                End Get
            End Property

            ''' <summary>
            ''' Nombre d'espèces dans la collection 'Cvo' ('Bovin', 'Ovin', 'Caprin' et/ou 'Volaille').
            ''' La valeur sera de '1' au maximum.
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property CvoNombreEspeces() As Integer Implements ITotauxCvo.CvoNombreEspeces
                Get
                    ' Fixed at 1 for a single article, whatever its CVO type.
                    Return 1
                End Get
            End Property

            ''' <summary>
            ''' Retourne une liste des espèces 
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property EspeceDictionary() As EspeceCvoDictionary Implements ITotauxCvo.EspeceDictionary
                Get
                    ' Builds a new dictionary on each call, keyed by short species codes. An entry
                    ' is added only when the corresponding amount's HasValue is true.
                    Dim espèceDico As New EspeceCvoDictionary
                    If Me.CvoBovin.HasValue Then
                        espèceDico.Add("B", Me.CvoBovin)
                    End If
                    If Me.CvoForfaitBovin.HasValue Then
                        espèceDico.Add("BF", Me.CvoForfaitBovin)
                    End If
                    If Me.CvoOvin.HasValue Then
                        espèceDico.Add("O", Me.CvoOvin)
                    End If
                    If Me.CvoCaprin.HasValue Then
                        espèceDico.Add("C", Me.CvoCaprin)
                    End If
                    If Me.CvoForfaitOC.HasValue Then
                        espèceDico.Add("ZF", Me.CvoForfaitOC)
                    End If
                    ' This entry repeats the amount already added under "O" or "C", because
                    ' CvoOvinCaprin returns the same total for either type.
                    If Me.CvoOvinCaprin.HasValue Then
                        espèceDico.Add("Z", Me.CvoOvinCaprin)
                    End If
                    If Me.CvoEquin.HasValue Then
                        espèceDico.Add("Q", Me.CvoEquin)
                    End If
                    If Me.CvoVolaille.HasValue Then
                        espèceDico.Add("V", Me.CvoVolaille)
                    End If
                    Return espèceDico
                End Get
            End Property

            ''' <summary>
            ''' Retorune le type de CVO
            ''' </summary>
            ''' <value></value>
            ''' <remarks></remarks>
            Public ReadOnly Property TypeCvo() As String
                Get
                    Return Me._TypeCvo
                End Get
            End Property

            ''' <summary>
            ''' Retourne l'ID de l'article
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property IdArticle() As Decimal
                Get
                    ' The integer id is widened to Decimal. It is used by ToString and is not used
                    ' by Equals, which compares the integer field.
                    Return New Decimal(Me._IdArticle)
                End Get
            End Property

        End Class

#End Region


#Region " Guts "

        ''' <summary>
        ''' Tester l'égalité de deux Article
        ''' </summary>
        ''' <param name="obj">Autre article</param>
        ''' <returns>
        ''' 'True' si les objets sont égaux, 'False' sinon.
        ''' </returns>
        ''' <remarks>
        ''' On essaye de ne pas prendre en compte de type scalaire
        ''' </remarks>
        <SuppressMessage("Microsoft.Performance", "CA1808:AvoidCallsThatBoxValueTypes")> _
        Public Overrides Function Equals(ByVal obj As Object) As Boolean

            ' Anything that is not a BaseArticle, including Nothing, is unequal.
            Dim art2 As BaseArticle = TryCast(obj, BaseArticle)
            If art2 Is Nothing Then Return False

            ' The runtime types must match exactly, so two different subclasses with the same key
            ' are never equal.
            If Not Object.Equals(Me.GetType(), art2.GetType()) Then Return False

            ' DirectCast requires the key value to be a boxed Integer. The comparison also needs a
            ' non-zero key, so an unsaved article with key 0 is not equal to any article, itself
            ' included.
            Dim idCourant As Integer = DirectCast(Me.DatabasePrimaryKeyValue, Integer)
            Return idCourant <> 0 And idCourant = art2.IdArticle

        End Function

        ''' <summary>
        ''' Serves as a hash function for a particular type.
        ''' Sert de fonction de hachage pour ce type.
        ''' </summary>
        ''' <returns>
        ''' A hash code for the current Object.
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        <SuppressMessage("Microsoft.Performance", "CA1808:AvoidCallsThatBoxValueTypes")> _
        Public Overrides Function GetHashCode() As Integer

            ' Retourn un XOR de tous les hash des données variables
            Return CInt(Me.DatabasePrimaryKeyValue) Xor Me._CdTarifArticle Xor Me._NbElements.GetHashCode()

        End Function

        ''' <summary>
        ''' Tester l'égalité de deux Article (exact)
        ''' </summary>
        ''' <param name="art1">Article 1</param>
        ''' <param name="art2">Article 2</param>
        ''' <returns>
        ''' Null_when art1 = Nothing
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Overloads Shared Operator =(ByVal art1 As BaseArticle, ByVal art2 As BaseArticle) As Boolean

            ' Returns False whenever the left side is Nothing, including when both sides are
            ' Nothing. Otherwise the result comes from Equals.
            If art1 Is Nothing Then Return False

            Return Object.Equals(art1, art2)

        End Operator

        ''' <summary>
        ''' Tester l'inégalité de deux Article (exact)
        ''' </summary>
        ''' <param name="art1">Article 1</param>
        ''' <param name="art2">Article 2</param>
        ''' <returns>
        ''' Null_when art1 = Nothing
        ''' </returns>
        ''' <remarks></remarks>
        Public Overloads Shared Operator <>(ByVal art1 As BaseArticle, ByVal art2 As BaseArticle) As Boolean

            ' Returns True whenever the left side is Nothing. Otherwise it negates Object.Equals.
            If art1 Is Nothing Then Return True

            Return Not Object.Equals(art1, art2)

        End Operator

        ''' <summary>
        ''' Fusionner un article avec un autre article (pas de type)
        ''' </summary>
        ''' <param name="other">Article à ajouter</param>
        ''' <returns>
        ''' Un nouvel Article fusionné
        ''' </returns>
        ''' <remarks></remarks>
        Public Function Add(ByVal other As BaseArticle) As BaseArticle

            ' Method form of the + operator, with the same checks and the same new, unparented
            ' result.
            Return Me + other

        End Function

#Region " Opérator + "

        ''' <summary>
        ''' Fusionner deux articles (pas de type)
        ''' </summary>
        ''' <param name="obj1">Premier article</param>
        ''' <param name="obj2">Deuxième article</param>
        ''' <returns>
        ''' Un nouvel Article fusionné
        ''' </returns>
        ''' <remarks></remarks>
        Public Shared Operator +(ByVal obj1 As BaseArticle, ByVal obj2 As BaseArticle) As BaseArticle

            ' Both operands are required. Neither one is modified, and the result is a separate
            ' new instance.
            If obj1 Is Nothing Then Throw New ArgumentNullException("obj1")
            If obj2 Is Nothing Then Throw New ArgumentNullException("obj2")

            ' The parent types are compared by reference, so both articles must have been built
            ' with the same Type object.
            If obj1.Type IsNot obj2.Type Then Throw New ArgumentException("L'addition ne peut se faire qu'avec des objets de même type.")
            ' The tariffs are compared by id. Each article must have a tariff, because
            ' TarifArticle is dereferenced here.
            If obj1.TarifArticle.IdTarifArticle <> obj2.TarifArticle.IdTarifArticle Then Throw New ArgumentException("L'addition ne peut se faire qu'avec des articles de même type.")

            ' Creates a new instance of the first operand's parent type through the CreateInstance
            ' extension, then casts it to BaseArticle.
            Dim articleValeur As BaseArticle = DirectCast(obj1.Type.CreateInstance(), BaseArticle)
            articleValeur.TarifArticle = obj1.TarifArticle
            ' Setting the tariff and then the quantity through the properties triggers
            ' CalculMontant each time. Adding 2 and 3.5 gives a merged quantity of 5.5.
            articleValeur.NombreElement = obj1.NombreElement + obj2.NombreElement
            ' The merged article has no parent piece. Its discount rate, observations and parent
            ' date and type are not copied from either operand.
            articleValeur.InternalParentCode = 0
            Return articleValeur

        End Operator

#End Region

#End Region

#Region " Shared "

        ''' <summary>
        ''' Données les calculs d'arrondi possibles au niveau d'un article.
        ''' </summary>
        ''' <param name="dtPiece">Date à tester</param>
        ''' <param name="typePiece">Type de pièce facture (Publique, Vitrine, Salage)</param>
        ''' <returns>
        ''' Le type d'arrondi
        ''' </returns>
        ''' <remarks>
        ''' Par défaut, la règle antérieure à mars 2008 sera appliquée.
        ''' </remarks>
        Friend Shared Function GetModeArrondi(ByVal dtPiece As Date, ByVal typePiece As String) As ModeArrondiArticle

            ' Pieces created before a fixed cutoff date always use exact arithmetic. This includes
            ' the default Date value of an article whose parent elements were never set.
            If dtPiece < New Date(2008, 3, 18) Then Return ModeArrondiArticle.Exact

            ' From the cutoff onward the mode depends on the piece type code. Any code not listed
            ' here raises InvalidOperationException.
            Select Case typePiece
                Case "P", "F", "O"
                    Return ModeArrondiArticle.Arrondi
                ' An empty type also gives rounded mode. In Visual Basic a Nothing string compares
                ' equal to "" in a Select Case, so a Nothing type falls into this branch as well.
                Case ""
                    Return ModeArrondiArticle.Arrondi
                Case "R"
                    Return ModeArrondiArticle.Exact
                Case Else
                    ' The message includes the rejected type code, formatted with the invariant
                    ' culture.
                    Throw New System.InvalidOperationException("Le type de facture '{0}' n'est pas pris en charge par la fonction GetArrondi().".ToFormatInvariant(typePiece))
            End Select

        End Function

#End Region

    End Class

End Namespace
