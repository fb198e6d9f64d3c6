Imports Lordaren.Core.DataLayer
Imports Lordaren.Facturation.DataLayer
Imports Lordaren.InterServices
Imports Lordaren.InterServices.DataLayer
Imports Lordaren.InterServices.Objets
Imports GallaTor
Imports GallaTor.Donnees.SqlServer
Imports Microsoft.Data.SqlClient

Namespace Objets
Partial Public Class Cotisation
    Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity


    ''' <summary>
    ''' Date (jour) de valeur pour gérer les évènements d'anniversaire
    ''' </summary>
    ''' <remarks>Rend automatiquement absolue la date saisie par l'utilisateur
    ''' Mets à jour les prix des articles dans le dictionnaire en langage de prix</remarks>
    Public Property DateValeur() As Date Implements IFactureEntity.DateValeur
        Get
            Return _DtValeur
        End Get
        Set(ByVal value As Date)
            ' The comparison uses the incoming value before it is cut to the day. A value on the
            ' same day as the stored one, but with a time part, therefore still raises the
            ' notifications and pushes the date to the items.
            If Equals(_DtValeur, value) = False Then
                Me.OnPropertyChanging("DateValeur")
                ' Date.MinValue is kept unchanged as the "no date" value. Any other date is cut to
                ' its day, so 14:30 on a given day is stored as midnight of that day.
                _DtValeur = If(value = Date.MinValue, Date.MinValue, value.Date)
                Me.OnPropertyChanged("DateValeur")

                ' The items dictionary may not be loaded yet. When it is Nothing, only the field
                ' changes, and the item dates are not touched here.
                If Me._DicArticlesTous IsNot Nothing Then Me._DicArticlesTous.UpdateDatePiece(Me._DtValeur)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mode de saisie du nombre de bovins d'une facture ou avoir
    ''' </summary>
    Public Property ModeNombreBovins() As String
        Get
            Return _ModeNbBovins
        End Get
        Set(ByVal value As String)
            If Not Equals(_ModeNbBovins, value) Then
                Me.OnPropertyChanging("ModeNombreBovins")
                _ModeNbBovins = value
                Me.OnPropertyChanged("ModeNombreBovins")

                ' The counting mode affects every LB and SQ billed item, including the second
                ' solidarity quota variants LBC2 and SQC2.
                Me.MajArticleFromCotisation("LB", "LBCL", "LBHC", "LBRE", "LBAS", "LBGD", "LBFD", "LBCS", "LBC2", "SQ", "SQRE", "SQAS", "SQGD", "SQFD", "SQCS", "SQC2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ces options est une aide pour le paramètrage d'anticipation de notification éléctronique et liés à l'exploitant.
    ''' Cette cotisation est "Abonnée Bovin" notification électronique
    ''' </summary>
    Public Property AvecAbonnementNotifElectronique() As Boolean
        Get
            Return _AvecAboNotifElec
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecAboNotifElec, value) Then
                Me.OnPropertyChanging("AvecAbonnementNotifElectronique")
                _AvecAboNotifElec = value
                Me.OnPropertyChanged("AvecAbonnementNotifElectronique")

                Me.MajArticleFromCotisation("FIEL")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si la cotisation est abonnée à l'EstElevage (Notif + SecurBovin)
    ''' </summary>
    Public Property EstAbonneEstElevageBovin As Boolean
        Get
            Return _EstAboEstElevageBovin
        End Get
        Set(value As Boolean)
            If Not Equals(_EstAboEstElevageBovin, value) Then
                Me.OnPropertyChanging("EstAbonneEstElevageBovin")
                _EstAboEstElevageBovin = value
                Me.OnPropertyChanged("EstAbonneEstElevageBovin")
                ' FIEL is shared by all electronic subscription flags. Any one of them changing
                ' recomputes it.
                Me.MajArticleFromCotisation("FIEL")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si la cotisation est abonnée à l'EstElevage (Suivi Ovin)
    ''' </summary>
    Public Property EstAbonneEstElevageOvin As Boolean
        Get
            Return _EstAboEstElevageOvin
        End Get
        Set(value As Boolean)
            If Not Equals(_EstAboEstElevageOvin, value) Then
                Me.OnPropertyChanging("EstAbonneEstElevageOvin")
                _EstAboEstElevageOvin = value
                Me.OnPropertyChanged("EstAbonneEstElevageOvin")
                Me.MajArticleFromCotisation("FIEL")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si la cotisation est abonnée au site Neutre Bovin
    ''' </summary>
    Public Property EstAbonneSiteNeutreBovin As Boolean
        Get
            Return _EstAboSiteNeutreBovin
        End Get
        Set(value As Boolean)
            If Not Equals(_EstAboSiteNeutreBovin, value) Then
                Me.OnPropertyChanging("EstAbonneSiteNeutreBovin")
                _EstAboSiteNeutreBovin = value
                Me.OnPropertyChanged("EstAbonneSiteNeutreBovin")
                Me.MajArticleFromCotisation("FIEL")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si la cotisation est abonnée à la Site Neutre Ovin
    ''' </summary>
    Public Property EstAbonneSiteNeutreOvin As Boolean
        Get
            Return _EstAboSiteNeutreOvin
        End Get
        Set(value As Boolean)
            If Not Equals(_EstAboSiteNeutreOvin, value) Then
                Me.OnPropertyChanging("EstAbonneSiteNeutreOvin")
                _EstAboSiteNeutreOvin = value
                Me.OnPropertyChanged("EstAbonneSiteNeutreOvin")
                Me.MajArticleFromCotisation("FIEL")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si la cotisation est abonnée à FTP
    ''' </summary>
    Public Property EstAbonneFtp As Boolean
        Get
            Return _EstAboFTP
        End Get
        Set(value As Boolean)
            If Not Equals(_EstAboFTP, value) Then
                Me.OnPropertyChanging("EstAbonneFtp")
                _EstAboFTP = value
                Me.OnPropertyChanged("EstAbonneFtp")
                Me.MajArticleFromCotisation("FIEL")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer l'abonnement cahier, pv de naissance et cpb pour les bovins canadiens
    ''' </summary>
    Public Property AvecAbonnementCpb() As Boolean
        Get
            Return _AvecAboCPB
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecAboCPB, value) Then
                Me.OnPropertyChanging("AvecAbonnementCpb")
                _AvecAboCPB = value
                Me.OnPropertyChanged("AvecAbonnementCpb")

                Me.MajArticleFromCotisation("FICP")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facture les veaux femelles canadiennes
    ''' </summary>
    Public Property AvecFactVeauxCPB() As Boolean
        Get
            Return _AvecFactVeauxCpb
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecFactVeauxCpb, value) Then
                Me.OnPropertyChanging("AvecFactVeauxCPB")
                _AvecFactVeauxCpb = value
                Me.OnPropertyChanged("AvecFactVeauxCPB")

                Me.MajArticleFromCotisation("VXCP")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nombre de veaux femelles canadiennes
    ''' </summary>
    Public Property NombreVeauxCPB() As Integer
        Get
            Return _NbVeauxCpb
        End Get
        Set(ByVal value As Integer)
            ' The field is Short while the property is Integer. The value is converted below.
            If Not Equals(_NbVeauxCpb, value) Then
                Me.OnPropertyChanging("NombreVeauxCPB")
                ' CType to Short throws OverflowException for values outside -32768..32767. By
                ' then OnPropertyChanging has already been raised, and the field keeps its old
                ' value. The same applies to every count that is stored as Short.
                _NbVeauxCpb = CType(value, Short)
                Me.OnPropertyChanged("NombreVeauxCPB")

                Me.MajArticleFromCotisation("VXCP")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer 1 document de circulation GDS par exploitation en OC
    ''' </summary>
    Public Property AvecDocumentCirculationOC() As Boolean
        Set(ByVal value As Boolean)
            If Not Equals(_AvecDocCircOC, value) Then
                Me.OnPropertyChanging("AvecDocumentCirculationOC")
                _AvecDocCircOC = value
                Me.OnPropertyChanged("AvecDocumentCirculationOC")

                Me.MajArticleFromCotisation("DOOC")
            End If
        End Set
        Get
            Return _AvecDocCircOC
        End Get
    End Property

    ''' <summary>
    ''' Nombre de documents de circulation à facturer en OC
    ''' </summary>
    Public Property NombreDocumentCirculationOC() As Integer
        Set(ByVal value As Integer)
            If Not Equals(_NbDocCircOC, value) Then
                Me.OnPropertyChanging("NombreDocumentCirculationOC")
                _NbDocCircOC = value
                Me.OnPropertyChanged("NombreDocumentCirculationOC")

                Me.MajArticleFromCotisation("DOOC")
            End If
        End Set
        Get
            Return _NbDocCircOC
        End Get
    End Property

    Public Property AvecForfaitElevageBovin As Boolean
        Get
            Return _AvecForfaitElevageBovin
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecForfaitElevageBovin, value) Then
                Me.OnPropertyChanging("AvecForfaitElevageBovin")
                _AvecForfaitElevageBovin = value
                Me.OnPropertyChanged("AvecForfaitElevageBovin")

                Me.MajArticleFromCotisation("FIEB")
            End If
        End Set
    End Property

    Public Property AvecForfaitElevageBovinGds As Boolean
        Get
            Return _AvecForfaitElevageBovinGDS
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecForfaitElevageBovinGDS, value) Then
                Me.OnPropertyChanging("AvecForfaitElevageBovinGds")
                _AvecForfaitElevageBovinGDS = value
                Me.OnPropertyChanged("AvecForfaitElevageBovinGds")
                Me.MajArticleFromCotisation("FIBG")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Indique si on facture le forfait ELEVAGE VOLAILLE
    ''' Type de cotisation L avec l'option avec Forfait Elevage
    ''' </summary>
    Public Property AvecForfaitElevageVolaille As Boolean
        Get
            Return _AvecForfaitElevageVolaille
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecForfaitElevageVolaille, value) Then
                Me.OnPropertyChanging("AvecForfaitElevageVolaille")
                _AvecForfaitElevageVolaille = value
                Me.OnPropertyChanged("AvecForfaitElevageVolaille")

                Me.MajArticleFromCotisation("FIVO")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si on facture la CVO VOLAILLE
    ''' Type de cotisation L avec l'option avec CVO
    ''' </summary>
    Public Property AvecCvoVolaille As Boolean
        Get
            Return _AvecCvoVolaille
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecCvoVolaille, value) Then
                Me.OnPropertyChanging("AvecCvoVolaille")
                _AvecCvoVolaille = value
                Me.OnPropertyChanged("AvecCvoVolaille")

                Me.MajArticleFromCotisation("CVOV")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si on facture une caisse de coup dur VOLAILLE (FICA ? DC)
    ''' Type de cotisation L
    ''' </summary>
    Public Property AvecCaisseCoupDurVolaille As Boolean
        Get
            Return _AvecCaisseCoupDurVolaille
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecCaisseCoupDurVolaille, value) Then
                Me.OnPropertyChanging("AvecCaisseCoupDurVolaille")
                _AvecCaisseCoupDurVolaille = value
                Me.OnPropertyChanged("AvecCaisseCoupDurVolaille")

                Me.MajArticleFromCotisation("CDVO")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nombre de participations Caisse de coup dur VOLAILLE (FICA ? DC)
    ''' Type de cotisation L
    ''' </summary>
    Public Property NombreCaisseCoupDurVolaille As Decimal
        Get
            Return _NbCaisseCoupDurVolaille
        End Get
        Set(value As Decimal)
            If Not Equals(_NbCaisseCoupDurVolaille, value) Then
                Me.OnPropertyChanging("NombreCaisseCoupDurVolaille")
                _NbCaisseCoupDurVolaille = value
                Me.OnPropertyChanged("NombreCaisseCoupDurVolaille")

                Me.MajArticleFromCotisation("CDVO")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer un second quota FICA
    ''' Type d'extension L ou R2. Pas d'option, mais l'article est saisi manuellement
    ''' sur la fiche de la cotisation. 
    ''' </summary>
    Public Property AvecPartCaisseSolidarite2() As Boolean
        Get
            Return _AvecPartCaisseSolidarite2
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecPartCaisseSolidarite2, value) Then
                Me.OnPropertyChanging("AvecPartCaisseSolidarite2")
                _AvecPartCaisseSolidarite2 = value
                Me.OnPropertyChanged("AvecPartCaisseSolidarite2")

                ' The second quota exists in three item codes, one per family, and all three are
                ' refreshed together.
                Me.MajArticleFromCotisation("LBC2", "FIC2", "SQC2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer la part asda (gds) recherche
    ''' </summary>
    Public Property AvecPartGdsAsdaRech() As Boolean
        Get
            Return _AvecPartGdsAsdaRech
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecPartGdsAsdaRech, value) Then
                Me.OnPropertyChanging("AvecPartGdsAsdaRech")
                _AvecPartGdsAsdaRech = value
                Me.OnPropertyChanged("AvecPartGdsAsdaRech")

                Me.MajArticleFromCotisation("SQGA")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer la part FMSE en VO
    ''' </summary>
    Public Property AvecPartFmse() As Boolean
        Get
            Return _AvecPartFMSE
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecPartFMSE, value) Then
                Me.OnPropertyChanging("AvecPartFmse")
                _AvecPartFMSE = value
                Me.OnPropertyChanged("AvecPartFmse")

                Me.MajArticleFromCotisation("SQFM")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer la part FICA SQUARE ? DC
    ''' </summary>
    Public Property AvecPartCaisseCoupDur As Boolean
        Get
            Return _AvecPartCaisseCoupDur
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecPartCaisseCoupDur, value) Then
                Me.OnPropertyChanging("AvecPartCaisseCoupDur")
                _AvecPartCaisseCoupDur = value
                Me.OnPropertyChanged("AvecPartCaisseCoupDur")

                Me.MajArticleFromCotisation("SQCD")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer le forfait elevage GDS en OC
    ''' </summary>
    Public Property AvecForfaitElevageGdsOC() As Boolean
        Get
            Return _AvecForfaitElevageOcGds
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecForfaitElevageOcGds, value) Then
                Me.OnPropertyChanging("AvecForfaitElevageGdsOC")
                _AvecForfaitElevageOcGds = value
                Me.OnPropertyChanged("AvecForfaitElevageGdsOC")

                Me.MajArticleFromCotisation("FIOG")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer la part Gds en OC
    ''' </summary>
    Public Property AvecPartGdsOC() As Boolean
        Get
            Return _AvecPartGdsOC
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecPartGdsOC, value) Then
                Me.OnPropertyChanging("AvecPartGdsOC")
                _AvecPartGdsOC = value
                Me.OnPropertyChanged("AvecPartGdsOC")

                Me.MajArticleFromCotisation("OCGD")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facture la part Fmse en OC
    ''' </summary>
    Public Property AvecPartFmseOC() As Boolean
        Get
            Return _AvecPartFmseOC
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecPartFmseOC, value) Then
                Me.OnPropertyChanging("AvecPartFmseOC")
                _AvecPartFmseOC = value
                Me.OnPropertyChanged("AvecPartFmseOC")

                Me.MajArticleFromCotisation("OCFM")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Facturer au moins une boucle N10
    ''' </summary>
    Public Property AvecFactBouclesN10() As Boolean
        Get
            Return _AvecFactBouclesN10
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecFactBouclesN10, value) Then
                Me.OnPropertyChanging("AvecFactBouclesN10")
                _AvecFactBouclesN10 = value
                Me.OnPropertyChanged("AvecFactBouclesN10")

                Me.MajArticleFromCotisation("BN10", "N10H", "N10F")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nombre de boucles comporant des boucles N10
    ''' </summary>
    Public ReadOnly Property NombreBouclesN10() As Integer
        Get
            ' Sum of FDX and HDX counts. For example, 3 HDX and 2 FDX give 5.
            Return NombreBouclesN10Fdx + NombreBouclesN10Hdx
        End Get
    End Property

    Public Property NombreBouclesN10Hdx() As Integer
        Set(ByVal value As Integer)
            If Not Equals(_NbBouclesN10HDX, value) Then
                ' The derived totals NombreBouclesN10 and NombreBouclesNaissanceBovins have no
                ' setter, so their notifications are raised from each component setter. A new
                ' component must raise them too.
                Me.OnPropertyChanging("NombreBouclesN10Hdx", "NombreBouclesN10", "NombreBouclesNaissanceBovins")
                ' Same Short range as NombreVeauxCPB. A value above 32767 throws after the
                ' changing notification.
                _NbBouclesN10HDX = CType(value, Short)
                Me.OnPropertyChanged("NombreBouclesN10Hdx", "NombreBouclesN10", "NombreBouclesNaissanceBovins")

                ' BNAI is billed on the combined birth-tag total, so any component count refreshes
                ' it along with its own N10 items.
                Me.MajArticleFromCotisation("BN10", "N10H", "BNAI")
            End If
        End Set
        Get
            Return _NbBouclesN10HDX
        End Get
    End Property

    Public Property NombreBouclesN10Fdx() As Integer
        Set(ByVal value As Integer)
            If Not Equals(_NbBouclesN10FDX, value) Then
                Me.OnPropertyChanging("NombreBouclesN10Fdx", "NombreBouclesN10", "NombreBouclesNaissanceBovins")
                ' Same Short range and overflow behaviour as the HDX count.
                _NbBouclesN10FDX = CType(value, Short)
                Me.OnPropertyChanged("NombreBouclesN10Fdx", "NombreBouclesN10", "NombreBouclesNaissanceBovins")

                Me.MajArticleFromCotisation("BN10", "N10F", "BNAI")
            End If
        End Set
        Get
            Return _NbBouclesN10FDX
        End Get
    End Property

    ''' <summary>
    ''' Indique si on facture des boucles R2 éléctronique
    ''' </summary>
    Public Property AvecFactBouclesR2Elec As Boolean
        Get
            Return _AvecFactBouclesR2Elec
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecFactBouclesR2Elec, value) Then
                Me.OnPropertyChanging("AvecFactBouclesR2Elec")
                _AvecFactBouclesR2Elec = value
                Me.OnPropertyChanged("AvecFactBouclesR2Elec")

                Me.MajArticleFromCotisation("BR2E", "R2EH", "R2EF")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique le nombre total des boucles R2 éléctroniques facturées
    ''' </summary>
    Public ReadOnly Property NombreBouclesR2Elec As Integer
        Get
            ' Sum of FDX and HDX electronic R2 counts. For example, 2 HDX and 3 FDX give 5.
            Return Me.NombreBouclesR2Fdx + Me.NombreBouclesR2Hdx
        End Get
    End Property

    ''' <summary>
    ''' indique le nombre de boucles R2 éléctroniques HDX
    ''' </summary>
    Public Property NombreBouclesR2Hdx As Integer
        Set(value As Integer)
            If Not Equals(_NbBouclesR2HDX, value) Then
                ' NombreBouclesR2Elec and NombreBouclesR2 are derived from this count, so they are
                ' notified here.
                Me.OnPropertyChanging("NombreBouclesR2Hdx", "NombreBouclesR2Elec", "NombreBouclesR2")
                ' Same Short range. Out-of-range values throw after OnPropertyChanging.
                _NbBouclesR2HDX = CType(value, Short)
                Me.OnPropertyChanged("NombreBouclesR2Hdx", "NombreBouclesR2Elec", "NombreBouclesR2")

                ' BREB depends on the overall R2 total, so every R2 count setter refreshes it.
                Me.MajArticleFromCotisation("BR2E", "R2EH", "BREB")
            End If
        End Set
        Get
            Return _NbBouclesR2HDX
        End Get
    End Property

    ''' <summary>
    ''' Indique le nombre de boucles R2 éléctroniques FDX
    ''' </summary>
    Public Property NombreBouclesR2Fdx As Integer
        Set(value As Integer)
            If Not Equals(_NbBouclesR2FDX, value) Then
                Me.OnPropertyChanging("NombreBouclesR2Fdx", "NombreBouclesR2Elec", "NombreBouclesR2")
                ' Same Short range. Out-of-range values throw after OnPropertyChanging.
                _NbBouclesR2FDX = CType(value, Short)
                Me.OnPropertyChanged("NombreBouclesR2Fdx", "NombreBouclesR2Elec", "NombreBouclesR2")

                Me.MajArticleFromCotisation("BR2E", "R2EF", "BREB")
            End If
        End Set
        Get
            Return _NbBouclesR2FDX
        End Get
    End Property

    Public Property AvecFactMouvements() As Boolean
        Get
            Return _AvecFactMouvements
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecFactMouvements, value) Then
                Me.OnPropertyChanging("AvecFactMouvements")
                _AvecFactMouvements = value
                Me.OnPropertyChanged("AvecFactMouvements")

                Me.MajArticleFromCotisation("SMVT")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date minimum à la quelle votre politique tarifaire propose d'offrir l'abonnement à la 
    ''' notification éléctronique.
    ''' </summary>
    Public Property DateMinimumAboNotifBovin As Date
        Get
            Return _DtMinAboNotifBovin
        End Get
        Set(ByVal Value As Date)
            ' This date is stored as given. It is neither cut to the day nor pushed to the items,
            ' unlike DateValeur.
            If Not Equals(_DtMinAboNotifBovin, Value) Then
                Me.OnPropertyChanging("DateMinimumAboNotifBovin")
                _DtMinAboNotifBovin = Value
                Me.OnPropertyChanged("DateMinimumAboNotifBovin")
            End If
        End Set
    End Property


    Public Property AvecFactBouclesNaissanceBovins As Boolean
        Get
            Return _AvecFactBouclesNaisBov
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecFactBouclesNaisBov, value) Then
                Me.OnPropertyChanging("AvecFactBouclesNaissanceBovins")
                _AvecFactBouclesNaisBov = value
                Me.OnPropertyChanged("AvecFactBouclesNaissanceBovins")
                MajArticleFromCotisation("BNAI")
            End If
        End Set
    End Property

    Public ReadOnly Property NombreBouclesNaissanceBovins As Integer
        Get
            ' N98 plus the N10 total. For example, 4 N98 with 3 HDX and 2 FDX N10 give 9 birth
            ' tags.
            Return NombreBouclesN98 + NombreBouclesN10
        End Get
    End Property


    ''' <summary>
    ''' Indique si on facture les boucles R2 (Elec et Conv)
    ''' </summary>
    Public Property AvecFactBouclesR2 As Boolean
        Get
            Return _AvecFactBouclesR2
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecFactBouclesR2, value) Then
                Me.OnPropertyChanging("AvecFactBouclesR2")
                _AvecFactBouclesR2 = value
                Me.OnPropertyChanged("AvecFactBouclesR2")

                Me.MajArticleFromCotisation("BREB")
            End If
        End Set
    End Property

    Public ReadOnly Property NombreBouclesR2 As Integer
        Get
            ' Conventional plus electronic R2. For example, 1 conventional, 2 HDX and 3 FDX give
            ' 6.
            Return NombreBouclesR2Conv + NombreBouclesR2Elec
        End Get
    End Property

    Public Property AvecFactBouclesN98() As Boolean
        Get
            Return _AvecFactBouclesN98
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_AvecFactBouclesN98, value) Then
                Me.OnPropertyChanging("AvecFactBouclesN98")
                _AvecFactBouclesN98 = value
                Me.OnPropertyChanged("AvecFactBouclesN98")

                Me.MajArticleFromCotisation("BN98")
            End If
        End Set
    End Property

    Public Property NombreBouclesN98 As Integer
        Get
            Return _NbBouclesN98
        End Get
        Set(value As Integer)
            If Not Equals(_NbBouclesN98, value) Then
                ' N98 is part of NombreBouclesNaissanceBovins, so that total is notified and BNAI
                ' is refreshed.
                Me.OnPropertyChanging("NombreBouclesN98", "NombreBouclesNaissanceBovins")
                ' Same Short range. Out-of-range values throw after OnPropertyChanging.
                _NbBouclesN98 = CType(value, Short)
                Me.OnPropertyChanged("NombreBouclesN98", "NombreBouclesNaissanceBovins")

                Me.MajArticleFromCotisation("BN98", "BNAI")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Facturer au moins une boucle R2 conv
    ''' </summary>
    Public Property AvecFactBouclesR2Conv As Boolean
        Get
            Return _AvecFactBouclesR2Conv
        End Get
        Set(value As Boolean)
            If Not Equals(_AvecFactBouclesR2Conv, value) Then
                Me.OnPropertyChanging("AvecFactBouclesR2Conv")
                _AvecFactBouclesR2Conv = value
                Me.OnPropertyChanged("AvecFactBouclesR2Conv")

                Me.MajArticleFromCotisation("BR2C")
            End If
        End Set
    End Property

    Public Property NombreBouclesR2Conv As Integer
        Get
            Return _NbBouclesR2Conv
        End Get
        Set(value As Integer)
            If Not Equals(_NbBouclesR2Conv, value) Then
                ' The conventional count is part of NombreBouclesR2, which is notified here, and
                ' BREB is refreshed.
                Me.OnPropertyChanging("NombreBouclesR2Conv", "NombreBouclesR2")
                ' Same Short range. Out-of-range values throw after OnPropertyChanging.
                _NbBouclesR2Conv = CType(value, Short)
                Me.OnPropertyChanged("NombreBouclesR2Conv", "NombreBouclesR2")

                Me.MajArticleFromCotisation("BR2C", "BREB")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pour les transferts de cotisations ATM
    ''' </summary>
    Public Property CodeCotisationTransfertAtm As Integer
        Get
            Return _CdComplCotisTrfAtm
        End Get
        Set(value As Integer)
            If Not Equals(_CdComplCotisTrfAtm, value) Then
                ' HasDetteCvoTransfereAtm depends on this code, so it is notified alongside it.
                Me.OnPropertyChanging("CodeCotisationTransfertAtm", "HasDetteCvoTransfereAtm")
                _CdComplCotisTrfAtm = value
                Me.OnPropertyChanged("CodeCotisationTransfertAtm", "HasDetteCvoTransfereAtm")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cotisation transférée à ATM par ce type de cotisation (que le code Complement correspond à cette Cotisation).
    ''' </summary>
    Public ReadOnly Property CotisationTransfertAtm As Cotisation
        Get
            ' Every read goes through LoadRelatedCotisationTrfATM before returning the field.
            Me.LoadRelatedCotisationTrfATM()
            Return _CotisationTrfATM
        End Get
    End Property

    ''' <summary>
    ''' Retourne l'organisme qui réalise la prestation pour cette cotisation
    ''' </summary>
    Public ReadOnly Property OrganismePrestation As Organisme
        Get
            ' An empty, Nothing or unknown code yields Nothing instead of a lookup failure.
            If Organisme.OrganismeExists(Me._CdOrganismePrest) Then
                Return Organisme.GetOrganisme(Me._CdOrganismePrest)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne l'identifiant de l'organisme qui présente la prestation.
    ''' </summary>
    Public Property CodeOrganismePrestation As String
        Get
            Return _CdOrganismePrest
        End Get
        Set(value As String)
            ' A non-empty code that is not a known Organisme is replaced by an empty string.
            ' Assigning an unknown code therefore clears any existing code instead of being
            ' rejected. Nothing passes through as Nothing.
            If Not String.IsNullOrEmpty(value) And Not Organisme.OrganismeExists(value) Then
                value = String.Empty
            End If

            If Not Equals(_CdOrganismePrest, value) Then
                Me.OnPropertyChanging("OrganismePrestation", "CodeOrganismePrestation")
                _CdOrganismePrest = value
                Me.OnPropertyChanged("OrganismePrestation", "CodeOrganismePrestation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Retourne le code du bordereau de transfert de dette ATM
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property CodeBordereauTransDetteAtm() As Integer Implements IElementTransfertDetteAtm.CodeBordereauTransDetteAtm
        Get
            Return _CdTransfertDetteAtm
        End Get
    End Property

    ''' <summary>
    ''' Retourne le Bordereau de Transfert dette ATM de la Cotisation.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property BordereauTransDetteAtm() As BordereauTransDetteAtm Implements IElementTransfertDetteAtm.BordereauTransDetteAtm
        Get
            ' Every read goes through LoadRelatedBordereauTransDetteATM before returning the
            ' field.
            Me.LoadRelatedBordereauTransDetteATM()
            Return _BordereauTransDetteATM
        End Get
    End Property

    ''' <summary>
    ''' Retourne la séquence de codebarre de cette cotisation.
    ''' </summary>
    Public ReadOnly Property SequenceCodeBarre As String
        Get
            ' The sequence is rebuilt from the current state on every read, so it always reflects
            ' the latest values.
            Return CodeBarreCotisationHelper.BuildSequenceCodeBarre(New CodeBarreCotisationElements(Me))
        End Get
    End Property

    ''' <summary>
    ''' Retourne la séquence de codebarre de cette cotisation pour l'impression 
    ''' dans laquelle les caractères de début et de fin de code 128 sont ajoutés.
    ''' </summary>
    Public ReadOnly Property SequenceCodeBarrePourImpression As String
        Get
            ' Built on top of SequenceCodeBarre, so it also recomputes on every read.
            Return GallaTor.Common.CodeBarre.ChaineVersCodeBarre128(SequenceCodeBarre)
        End Get
    End Property


    ''' <summary>
    ''' Indique si l'exploitant a souscrit à la cie d'équarrissage
    ''' </summary>
    Public Property AvecCieEquarrissage As Boolean
        Get
            Return _AvecCieEquarrissage
        End Get
        Set(value As Boolean)
            ' For years before 2009 the option is forced off, and the CIE-related items are
            ' recomputed only if the stored value actually flips.
            If _Annee < 2009 Then value = False
            If Not Equals(_AvecCieEquarrissage, value) Then
                Me.OnPropertyChanging("AvecCieEquarrissage")
                _AvecCieEquarrissage = value
                Me.OnPropertyChanged("AvecCieEquarrissage")
                ' Both Cie options refresh the same item list. Keep this list identical to the one
                ' in AvecForfaitCie.
                Me.MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si on facture le forfait Cie
    ''' </summary>
    Public Property AvecForfaitCie As Boolean
        Get
            ' When the equarrissage subscription is off, this reads False whatever the stored flag
            ' holds. The stored flag is kept, so it shows again once AvecCieEquarrissage is set
            ' back to True.
            If Me.AvecCieEquarrissage Then
                Return _AvecForfaitCie
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            ' For years before 2009 any assignment is turned into False. Setting True there only
            ' clears a stored True.
            If _Annee < 2009 Then value = False
            ' The comparison is made against the stored field, not the getter. A change can
            ' therefore trigger an item refresh even while the getter reads False.
            If Not Equals(_AvecForfaitCie, value) Then
                Me.OnPropertyChanging("AvecForfaitCie", "SansForfaitCie")
                _AvecForfaitCie = value
                Me.OnPropertyChanged("AvecForfaitCie", "SansForfaitCie")
                Me.MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indique si l'exploitant refuse le forfait Cie.
    ''' </summary>
    Public ReadOnly Property SansForfaitCie As Boolean
        Get
            ' True only when the equarrissage subscription is on and the forfait is not. Both
            ' False and "not subscribed" read as False here.
            If Me.AvecCieEquarrissage Then
                Return Not Me.AvecForfaitCie
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne l'espèce de regroupement des espèces de l'Exploitation liées
    ''' à cette cotisation
    ''' </summary>
    Public Property EspeceRegroupement As String
        Get
            Return _EspeceRegroupement
        End Get
        Set(value As String)
            If Not Equals(_EspeceRegroupement, value) Then
                ' The three EspeceRegroupementHas flags are derived from this value, so their
                ' notifications are raised here too.
                Me.OnPropertyChanging("EspeceRegroupement", "EspeceRegroupementHasBovins", "EspeceRegroupementHasOvinsCaprins", "EspeceRegroupementHasVolailles")
                _EspeceRegroupement = value
                Me.OnPropertyChanged("EspeceRegroupement", "EspeceRegroupementHasBovins", "EspeceRegroupementHasOvinsCaprins", "EspeceRegroupementHasVolailles")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Retourne true si cette cotisation est rattachée aux espèces bovines
    ''' </summary>
    Public ReadOnly Property EspeceRegroupementHasBovins As Boolean
        Get
            ' "M" counts as both bovine and ovine/caprine, so a "M" grouping makes this and
            ' EspeceRegroupementHasOvinsCaprins both true. A Nothing grouping compares as an empty
            ' string and gives False.
            Return (Me.EspeceRegroupement = "B" Or Me.EspeceRegroupement = "M")
        End Get
    End Property

    ''' <summary>
    ''' Retourne true si cette cotisation est rattachée aux espèces ovines et/ou caprines
    ''' </summary>
    Public ReadOnly Property EspeceRegroupementHasOvinsCaprins As Boolean
        Get
            Return (Me.EspeceRegroupement = "Z" Or Me.EspeceRegroupement = "M")
        End Get
    End Property

    ''' <summary>
    ''' Retourne true si cette cotisation est rattachée aux espèces volailles
    ''' </summary>
    Public ReadOnly Property EspeceRegroupementHasVolailles As Boolean
        Get
            ' Only "V" means poultry. "M" does not include volailles.
            Return (Me.EspeceRegroupement = "V")
        End Get
    End Property

    ''' <summary>
    ''' Retourne true si cette cotisation est cotisation qui a été créé à 
    ''' partir d'un autre cotisation afin de l'affecter à une exploitation parrainée
    ''' ou d'un autre exploitant.
    ''' </summary>
    Public Property ModeSpecial As Boolean
        Get
            Return _ModeSpecial
        End Get
        Set(value As Boolean)
            ' The assignment raises no notifications and refreshes no item.
            _ModeSpecial = value
        End Set
    End Property

    ''' <summary>
    ''' Bilan CVO à verser à l'ODEADOM d'une cotisé adhérent.
    ''' </summary>
    Public ReadOnly Property BilanCvo As BilanCvoCotisation
        Get
            ' Every read goes through LoadRelatedBilanCvo(False) before returning the field.
            Me.LoadRelatedBilanCvo(False)
            Return _BilanCvo
        End Get
    End Property

    ''' <summary>
    ''' Retourne le Type de cotisation de cette cotisation
    ''' </summary>
    Public ReadOnly Property TypeCotisation As TypeCotisation
        Get
            ' The type of cotisation is looked up again on each access. Every derived property
            ' below repeats that lookup.
            Return Facturation.Objets.TypeCotisation.GetTypeCotisation(Me._CdTypeCotisation)
        End Get
    End Property

    ''' <summary>
    ''' Retourne le code du mode de sélection du Type de cotisation de cette cotisation
    ''' </summary>
    Public ReadOnly Property CodeModeSelection As String
        Get
            Dim t = Me.TypeCotisation

            ' Without a type of cotisation this returns an empty string, not Nothing.
            If Not t Is Nothing Then
                Return t.CodeModeSelection
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne le code de l'Espece de cette cotisation
    ''' </summary>
    Public ReadOnly Property CodeEspece As String
        Get
            Dim t = Me.TypeCotisation

            If Not t Is Nothing Then
                Return t.CodeEspece
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne le code de la sous cotisation de cette cotisation
    ''' </summary>
    ''' <remarks>Retourne une chaine vide si le Type de cotisation de cette cotisation n'est pas initialisé.</remarks>
    Public ReadOnly Property CodeSousTypeCotisation As String
        Get
            Dim t = Me.TypeCotisation

            If Not t Is Nothing Then
                Return t.CodeSousTypeCotisation
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne le libelle de cette cotisation
    ''' </summary>
    Public ReadOnly Property LibelleTypeCotisation As String
        Get
            Dim t = Me.TypeCotisation

            If Not t Is Nothing Then
                Return t.Libelle
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne la version du code barre de cette cotisation.
    ''' </summary>
    Public ReadOnly Property CodeBarreVersion As CodeBarreCotisationVersion
        Get
            Dim t = Me.TypeCotisation

            If Not t Is Nothing Then
                Return t.CodeBarreVersion
            Else
                ' NonDefini stands for "no type of cotisation", so callers never receive a null
                ' version.
                Return CodeBarreCotisationVersion.NonDefini
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne true si le type de cotisation lié a cette cotisation permet d'ajouter 
    ''' des articles facultatifs (du type convention d'élevage).
    ''' </summary>
    ''' <remarks>Retourne false si le type de cotisation lié est non défini.</remarks>
    Public ReadOnly Property AvecArticleFacultatif As Boolean
        Get
            Dim t = Me.TypeCotisation

            If Not t Is Nothing Then
                Return t.AvecArticleFacultatif
            Else
                ' An undefined type of cotisation disallows optional items.
                Return False
            End If
        End Get
    End Property


    ''' <summary>
    ''' Retourne la prestation réalisée par l'organisme pour cette cotisation
    ''' </summary>
    ''' <value>La prestation liée à cette cotisation</value>
    Public Property Prestation As Prestation Implements IFactureEntity.Prestation
        Get
            Dim oTypeCot = Me.TypeCotisation

            ' Returns Nothing when either the type or its prestation is missing.
            If oTypeCot Is Nothing OrElse oTypeCot.Prestation Is Nothing Then
                Return Nothing
            End If

            Return oTypeCot.Prestation
        End Get
        Set(value As Prestation)
            ' The prestation is always derived from the type of cotisation. The setter exists only
            ' to satisfy IFactureEntity and throws on every call.
            Throw New InvalidOperationException("Il n'est pas possible de définir la prestation pour une cotisation par l'affectation d'une valeur à la propriété 'Prestation'.")
        End Set
    End Property

    ''' <summary>
    ''' Retourne la date de début de suivi d'une APCA
    ''' </summary>
    ''' <remarks>Pour le moment retourne le 1 juillet de l'années précédente au début de campagne</remarks>
    Public ReadOnly Property DateDebutSuiviApca As Date
        Get
            Dim oTypeCot = Me.TypeCotisation

            If oTypeCot Is Nothing OrElse oTypeCot.Campagne Is Nothing Then
                Return Date.MinValue
            End If

            ' Only the SQ and SQOC selection modes have an APCA follow-up period. Every other
            ' mode, a missing type or a missing campaign returns Date.MinValue as "no period".
            If oTypeCot.CodeModeSelection <> "SQ" AndAlso oTypeCot.CodeModeSelection <> "SQOC" Then
                Return Date.MinValue
            End If

            ' The period is taken from the campaign before the one on the type of cotisation, via
            ' the Campagne minus operator.
            Return (oTypeCot.Campagne - 1).PremierJour
        End Get
    End Property

    ''' <summary>
    ''' Retourne la date de fin de suivi d'une APCA
    ''' </summary>
    ''' <remarks>Pour le moment retourne le 30 juin de l'années précédente à la fin de campagne</remarks>
    Public ReadOnly Property DateFinSuiviApca As Date
        Get
            Dim oTypeCot = Me.TypeCotisation

            If oTypeCot Is Nothing OrElse oTypeCot.Campagne Is Nothing Then
                Return Date.MinValue
            End If

            ' Same mode filter as DateDebutSuiviApca. Both bounds must stay in step so that a
            ' period is either fully defined or fully MinValue.
            If oTypeCot.CodeModeSelection <> "SQ" AndAlso oTypeCot.CodeModeSelection <> "SQOC" Then
                Return Date.MinValue
            End If

            Return (oTypeCot.Campagne - 1).DernierJour
        End Get
    End Property

    ''' <summary>
    ''' Date du début de suivi d'un doc de circulation OC
    ''' </summary>
    Public ReadOnly Property DateDebutDocCirculationOC As Date
        Get
            Dim oTypeCot = Me.TypeCotisation

            ' Date.MinValue means the type of cotisation does not bill OC circulation documents,
            ' or it has no campaign.
            If oTypeCot Is Nothing OrElse oTypeCot.Campagne Is Nothing OrElse Not oTypeCot.AvecDocumentCirculationOC Then
                Return Date.MinValue
            End If

            Return (oTypeCot.Campagne - 1).PremierJour
        End Get
    End Property

    ''' <summary>
    ''' Date de la fin de suivi d'un doc de circulation OC
    ''' </summary>
    Public ReadOnly Property DateFinDocCirculationOC As Date
        Get
            Dim oTypeCot = Me.TypeCotisation

            ' Same guard as DateDebutDocCirculationOC, so the start and the end are MinValue
            ' together.
            If oTypeCot Is Nothing OrElse oTypeCot.Campagne Is Nothing OrElse Not oTypeCot.AvecDocumentCirculationOC Then
                Return Date.MinValue
            End If

            Return (oTypeCot.Campagne - 1).DernierJour
        End Get
    End Property


End Class
End Namespace
