Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports Lordaren.Elevage
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports Lordaren.Elevage.Objets.GestionCheptel
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.References
Imports GallaTor.SqlServer
Imports Lordaren.Facturation.Process.Extractions

Namespace Objets.Extractions.FenbeLor
    ''' <summary>
    ''' Cette classe définit un objet métier correspondant aux propriétés facturables pour un élevage pour un contrôle laitier.
    ''' </summary>
    ''' <remarks>
    ''' La classe est définie en lecture seule. Une fois générée, elle ne peut plus être modifiée avec écriture dans la base de données.
    ''' Version stable depuis la 2.1.0.0
    ''' Date de la dernière modification : $Date: 2018-09-07 11:26:11 +0200 (ven. 07 sept. 2018) $
    ''' </remarks>
    <Serializable()> _
    Public NotInheritable Class ControleLaitierFenbeLor
        Inherits DataEntity
        Implements ICopyable(Of ControleLaitierFenbeLor)
        Implements IProcessErrors

#Region " Champs membres "
        ' champs provenant du passage à l'UL
        Private _NumeroCheptel As IdentifiantCheptel
        Private _Cheptel As Cheptel
        Private _UL As UniteLaitiere
        Private _Contrats As List(Of ContratPeseeCL)
        Private _Periode As String
        Private _DtDebPeriode As Date
        Private _DtFinPeriode As Date
        Private _Passages As RefletCLCollection
        Private _Errors As New ProcessErrorCollection()
        Private ReadOnly _CatPrest As CategoriePrestation
        Private _FacturationSpeciale As Boolean
        ' informations supplémentaires
        Private WithEvents _Controle1 As PassageCL
        Private WithEvents _Controle2 As PassageCL
        Private WithEvents _Controle3 As PassageCL
        Private _TypeFacture As String
        Private _LibelleTypeFacture As String
        Private _Secteur As String
        Private _BallmannExemptCotisationBase As Boolean
        Private _BallmannDemiCotisationBase As Boolean
        Private _ExemptLocationPreleveurRobot As Boolean
        Private _DemiLocationPreleveurRobot As Boolean
        Private _LocationPreleveurRobotCalcule As Boolean
        Private _LocationPreleveurRobot As Boolean
        Private _ContratDifferents As Boolean
        Private _ContratAvecZeroVP As Boolean
        Private _ProtocoleNonValide As Boolean
        Private _ConseilNonValide As Boolean
        Private _NbCotBase As Decimal
        Private _NbVachesMoyenne As Decimal
        Private _NbVachesFacturees As Decimal
        Private _SansPesee As Boolean
        Private _TypeProtocoleCalcule As TypageProtocolePeseeCL
        Private _TypeProtocoleFacture As TypageProtocolePeseeCL
        Private _NbConseilCalcule As Decimal
        Private _NbConseilFacture As Decimal
        Private _TypeConseilCalcule As TypageConseilCL
        Private _TypeConseilFacture As TypageConseilCL
        Private _SubventionFamCalcule As TypeSubventionFam
        Private _SubventionFAMFacture As TypeSubventionFam
        Private _AvecReducConseil As Boolean
        Private _NbLocationPreleveurRobot As Decimal
        Private _CetomirFinPeriode As OptionAboCL
        Private _AvecCetomir As Boolean
        Private _Commentaire As String
#End Region

#Region " Constructeurs "
        ''' <summary>
        ''' Construit un nouvel objet ControleLaitier pour le premier appel.
        ''' </summary>
        ''' <param name="ul">L'unité laitière à prendre en compte pour ce nouvel objet.</param>
        ''' <param name="chept">Le cheptel recevant le contrôle laitier.</param>
        ''' <param name="contrats">Les contrats CL à prendre en compte pour cet élevage sur la période.</param>
        ''' <param name="periode">Le mois facturé pour ce contrôle.</param>
        ''' <param name="dtDebPeriode">La date de début de période (1er jour du mois facturé).</param>
        ''' <param name="dtFinPeriode">La date de fin de période (dernier jour du mois facturé).</param>
        ''' <param name="facturationSpeciale">Indique si c'est une facturation en cours d'année (True) ou une facturation en fin d'année (False).</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal ul As UniteLaitiere, ByVal chept As Cheptel, ByVal contrats As IEnumerable(Of ContratPeseeCL), ByVal periode As String, _
                       ByVal dtDebPeriode As Date, ByVal dtFinPeriode As Date, ByVal facturationSpeciale As Boolean)
            ' Every reference argument is required. The herd, UL and contracts are read directly
            ' below and during the first calculation.
            If ul Is Nothing Then
                Throw New ArgumentNullException("ul")
            End If
            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If
            If contrats Is Nothing Then
                Throw New ArgumentNullException("contrats")
            End If
            If periode Is Nothing Then
                Throw New ArgumentNullException("periode")
            End If
            ' For a Date, Nothing means the default value. An unset start or end date is therefore
            ' rejected with the same exception type as a null reference.
            If dtDebPeriode = Nothing Then
                Throw New ArgumentNullException("dtDebPeriode")
            End If
            If dtFinPeriode = Nothing Then
                Throw New ArgumentNullException("dtFinPeriode")
            End If

            ' This flag only gates the FAM subsidy checks in RefreshErrors.
            _FacturationSpeciale = facturationSpeciale

            ' on met à jour les éléments venant de l'UL
            _UL = ul
            ' The UL and herd must be set before the service category lookup and the complement
            ' loads, which both read them.
            _Cheptel = chept

            ' on récupère la catégorie de prestation qui sera générée pour facturer le CL de cet élevage
            _CatPrest = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "CLAIT")

            ' The category is needed by the direct-debit counts, both here and in error 12.
            ' Failing early keeps a half-built object from being calculated.
            If _CatPrest Is Nothing Then
                Throw New InvalidOperationException(String.Format("La catégorie de prestation '{0}' n'a pas pû être chargée correctement", "CLAIT"))
            End If

            _NumeroCheptel = _Cheptel.NumeroCheptel
            ' Copying into a new list enumerates the caller's sequence once and isolates the
            ' object from later changes to it.
            _Contrats = New List(Of ContratPeseeCL)(contrats)
            If (_Contrats IsNot Nothing) AndAlso (_Contrats.Count > 0) Then
                ' The sector is taken from the contract with the latest start date: the list is
                ' sorted ascending and its last element is read. The sort is stable, so among
                ' contracts with the same start date the last one in input order wins. With no
                ' contract the sector is an empty string.
                _Secteur = (From c As ContratPeseeCL In _Contrats Order By c.DateDebutContrat).ElementAtOrDefault(_Contrats.Count - 1).Secteur
            Else
                _Secteur = String.Empty
            End If
            _Periode = periode
            _DtDebPeriode = dtDebPeriode
            _DtFinPeriode = dtFinPeriode

            ' Only an authorisation valid at period end for the full herd identifier switches
            ' billing to direct debit ("P"). Otherwise it stays an invoice ("F"). Error 12 reports
            ' an authorisation that exists for the herd number but not for the current holder;
            ' that case is billed as "F" here.
            If AdhesionPrelAuto.GetCount(_NumeroCheptel, _CatPrest, _DtFinPeriode, True) = 0 Then
                _TypeFacture = "F"
                _LibelleTypeFacture = "Facture"
            Else
                _TypeFacture = "P"
                _LibelleTypeFacture = "Prélèvement"
            End If

            ' on initialise si le complément Ballmann est actif ou non sur la période
            Dim compBaxco As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_BAXCO", FenbeLorGlobals.ServiceElevageCara)
            ' Every complement is tested at the period end date only. A complement that ends
            ' during the month is therefore not applied.
            _BallmannExemptCotisationBase = compBaxco.IsComplementActif(_Cheptel, _DtFinPeriode)

            ' on initialise si le complément DEMI cotisation de base pour le Ballmann est actif ou non sur la période
            Dim compBADCO As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_BADCO", FenbeLorGlobals.ServiceElevageCara)
            _BallmannDemiCotisationBase = compBADCO.IsComplementActif(_Cheptel, _DtFinPeriode)

            ' on initialise si le complément exonération de la location par l'élevage du préleveur automatique est actif ou non sur la période
            Dim compPRXLO As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_PRXLO", FenbeLorGlobals.ServiceElevageCara)
            _ExemptLocationPreleveurRobot = compPRXLO.IsComplementActif(_Cheptel, _DtFinPeriode)

            ' on initialise si le complément DEMI location par l'élevage du préleveur automatique est actif ou non sur la période
            Dim compDPRLO As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_DPRLO", FenbeLorGlobals.ServiceElevageCara)
            _DemiLocationPreleveurRobot = compDPRLO.IsComplementActif(_Cheptel, _DtFinPeriode)

            ' on initialise l'indicateur concernant les subventions FAM et on leur affecte les bonnes valeurs
            Dim compFAM_P As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_FAM_P", FenbeLorGlobals.ServiceElevageCara)
            Dim compFAM_M As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_FAM_M", FenbeLorGlobals.ServiceElevageCara)
            Dim fam_P As Boolean = compFAM_P.IsComplementActif(_Cheptel, _DtFinPeriode)
            Dim fam_M As Boolean = compFAM_M.IsComplementActif(_Cheptel, _DtFinPeriode)
            ' A herd on both FAM lists is calculated as PlaineMontagne, but its billed value is left
            ' NonDefini so that staff must choose. Error 41 reports this in FAM mode. Each single
            ' list is billed as calculated.
            If fam_P And fam_M Then
                _SubventionFamCalcule = TypeSubventionFam.PlaineMontagne
                _SubventionFAMFacture = TypeSubventionFam.NonDefini
            ElseIf fam_P And Not fam_M Then
                _SubventionFamCalcule = TypeSubventionFam.Plaine
                _SubventionFAMFacture = TypeSubventionFam.Plaine
            ElseIf Not fam_P And fam_M Then
                _SubventionFamCalcule = TypeSubventionFam.Montagne
                _SubventionFAMFacture = TypeSubventionFam.Montagne
            Else
                _SubventionFamCalcule = TypeSubventionFam.Aucun
                _SubventionFAMFacture = TypeSubventionFam.Aucun
            End If

            ' à la fin, on charge explicitement les passages et les contrôles pour cet élevage sur la période
            _Passages = RefletCLCollection.Load(_Cheptel, dtDebPeriode, dtFinPeriode, True)

            ' The passages are sorted by control date so that slots 1 to 3 are chronological. Only
            ' the first three fill slots. Any more stay in _Passages and are reported by error 22.
            If _Passages IsNot Nothing AndAlso _Passages.Count > 0 Then
                ' On a trouvé des contrôles : elles sont triées par date de passage
                _Passages = RefletCLCollection.NewInstance((From reflet As RefletCL In _Passages Order By reflet.DateControle))
                If _Passages.Count >= 1 Then
                    _Controle1 = New PassageCL(_Passages.Item(0), _DtDebPeriode, _DtFinPeriode)
                End If
                If _Passages.Count >= 2 Then
                    _Controle2 = New PassageCL(_Passages.Item(1), _DtDebPeriode, _DtFinPeriode)
                End If
                If _Passages.Count >= 3 Then
                    _Controle3 = New PassageCL(_Passages.Item(2), _DtDebPeriode, _DtFinPeriode)
                End If
            End If
            ' Missing slots get an empty placeholder instead of Nothing. Every slot accessor and
            ' the calculation read the three slots without null checks.
            If _Controle1 Is Nothing Then
                _Controle1 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)
            End If
            If _Controle2 Is Nothing Then
                _Controle2 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)
            End If
            If _Controle3 Is Nothing Then
                _Controle3 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)
            End If

            ' -- Gestion des valeurs quand un abonnement CETOMIR a été trouvé -- '
            Dim abonnements As OptionAboCLCollection = OptionAboCLCollection.Load(_NumeroCheptel, _DtFinPeriode)
            ' Only the first CETOMIR option in the loaded order is kept. With no such option at
            ' period end, the field stays Nothing and AvecCetomir ends up False.
            _CetomirFinPeriode = Nothing
            ' The options are loaded for the period end date. The warnings in RefreshErrors load
            ' them over the whole period instead.
            For Each abo As OptionAboCL In abonnements
                If abo.EstCetomir Then
                    _CetomirFinPeriode = abo
                    Exit For
                End If
            Next abo

            ' The calculation runs last because it needs the slots, the UL, the complements and
            ' the CETOMIR option. It ends by building the error list.
            Calculer()
        End Sub
#End Region

#Region " Méthodes de sérialisation "
        ''' <summary>
        ''' Constructeur utilisé pendant la désérialisation, classe scellée : privé
        ''' </summary>
        ''' <param name="info">Informations de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Sérialise cette instance dans les informations de sérialisation spécifiées.
        ''' </summary>
        ''' <param name="info">Paramètres de sérialisation.</param>
        ''' <param name="context">Paramètres de contexte, hérités et à ignorer</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Sérialisation spécifique
        ''' </summary>
        ''' <param name="writer">Ecrivain de sérialisation</param>
        ''' <param name="context">Objet de contexte ou null</param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            ' The base class data must come first. The fields below are read back in exactly this
            ' order, so a new field has to be added at the same position in both methods.
            ' _CatPrest is not part of the stream.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Membres privés
            writer.WriteObject(_NumeroCheptel)
            writer.WriteObject(_Cheptel)
            writer.WriteObject(_UL)
            writer.WriteObject(_Contrats)
            Call writer.WriteOptimized(_Periode)
            Call writer.WriteOptimized(_DtDebPeriode)
            Call writer.WriteOptimized(_DtFinPeriode)
            writer.WriteObject(_Passages)
            writer.WriteObject(_Errors)
            writer.Write(_FacturationSpeciale)
            writer.WriteObject(_Controle1)
            writer.WriteObject(_Controle2)
            writer.WriteObject(_Controle3)
            Call writer.WriteOptimized(_TypeFacture)
            Call writer.WriteOptimized(_LibelleTypeFacture)
            Call writer.WriteOptimized(_Secteur)
            writer.Write(_BallmannExemptCotisationBase)
            writer.Write(_BallmannDemiCotisationBase)
            writer.Write(_ExemptLocationPreleveurRobot)
            writer.Write(_DemiLocationPreleveurRobot)
            writer.Write(_LocationPreleveurRobotCalcule)
            writer.Write(_LocationPreleveurRobot)
            writer.Write(_ContratDifferents)
            writer.Write(_ContratAvecZeroVP)
            writer.Write(_ProtocoleNonValide)
            writer.Write(_ConseilNonValide)
            Call writer.WriteOptimized(_NbCotBase)
            Call writer.WriteOptimized(_NbVachesMoyenne)
            Call writer.WriteOptimized(_NbVachesFacturees)
            writer.Write(_SansPesee)
            writer.WriteObject(_TypeProtocoleCalcule)
            writer.WriteObject(_TypeProtocoleFacture)
            writer.WriteObject(_NbConseilCalcule)
            writer.WriteObject(_NbConseilFacture)
            writer.WriteObject(_TypeConseilCalcule)
            writer.WriteObject(_TypeConseilFacture)
            writer.WriteObject(_SubventionFamCalcule)
            writer.WriteObject(_SubventionFAMFacture)
            writer.Write(_AvecReducConseil)
            Call writer.WriteOptimized(_NbLocationPreleveurRobot)
            ' Written and read through the Commentaire property, which stores the value as given.
            Call writer.WriteOptimized(Commentaire)
            writer.WriteObject(_CetomirFinPeriode)
            writer.WriteObject(_AvecCetomir)
        End Sub

        ''' <summary>
        ''' Désérialisation spécifique
        ''' </summary>
        ''' <param name="reader">Lecteur de sérialisation</param>
        ''' <param name="context">Objet de contexte ou null</param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' The base class data is read before the fields, mirroring the write side.
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' Membres privés
                _NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                _Cheptel = DirectCast(.ReadObject(), Cheptel)
                _UL = DirectCast(.ReadObject(), UniteLaitiere)
                _Contrats = DirectCast(.ReadObject(), List(Of ContratPeseeCL))
                _Periode = .ReadOptimizedString()
                _DtDebPeriode = .ReadOptimizedDateTime()
                _DtFinPeriode = .ReadOptimizedDateTime()
                _Passages = DirectCast(.ReadObject(), RefletCLCollection)
                _Errors = DirectCast(.ReadObject(), ProcessErrorCollection)
                _FacturationSpeciale = .ReadBoolean()
                _Controle1 = DirectCast(.ReadObject(), PassageCL)
                _Controle2 = DirectCast(.ReadObject(), PassageCL)
                _Controle3 = DirectCast(.ReadObject(), PassageCL)
                _TypeFacture = .ReadOptimizedString()
                _LibelleTypeFacture = .ReadOptimizedString()
                _Secteur = .ReadOptimizedString()
                _BallmannExemptCotisationBase = .ReadBoolean()
                _BallmannDemiCotisationBase = .ReadBoolean()
                _ExemptLocationPreleveurRobot = .ReadBoolean()
                _DemiLocationPreleveurRobot = .ReadBoolean()
                _LocationPreleveurRobotCalcule = .ReadBoolean()
                _LocationPreleveurRobot = .ReadBoolean()
                _ContratDifferents = .ReadBoolean()
                _ContratAvecZeroVP = .ReadBoolean()
                _ProtocoleNonValide = .ReadBoolean()
                _ConseilNonValide = .ReadBoolean()
                _NbCotBase = .ReadOptimizedDecimal()
                _NbVachesMoyenne = .ReadOptimizedDecimal()
                _NbVachesFacturees = .ReadOptimizedDecimal()
                _SansPesee = .ReadBoolean()
                _TypeProtocoleCalcule = DirectCast(.ReadObject(), TypageProtocolePeseeCL)
                _TypeProtocoleFacture = DirectCast(.ReadObject(), TypageProtocolePeseeCL)
                _NbConseilCalcule = DirectCast(.ReadObject(), Decimal)
                _NbConseilFacture = DirectCast(.ReadObject(), Decimal)
                _TypeConseilCalcule = DirectCast(.ReadObject(), TypageConseilCL)
                _TypeConseilFacture = DirectCast(.ReadObject(), TypageConseilCL)
                _SubventionFamCalcule = DirectCast(.ReadObject(), TypeSubventionFam)
                _SubventionFAMFacture = DirectCast(.ReadObject(), TypeSubventionFam)
                _AvecReducConseil = .ReadBoolean
                _NbLocationPreleveurRobot = .ReadOptimizedDecimal()
                ' Read through the property, in the same position as it was written.
                Commentaire = .ReadOptimizedString()
                _CetomirFinPeriode = DirectCast(.ReadObject(), OptionAboCL)
                _AvecCetomir = DirectCast(.ReadObject(), Boolean)
            End With
        End Sub
#End Region

#Region " Implémentation de ICopiable(Of ControleLaitierFenbeLor) "
        ''' <summary>
        ''' Copie cette instance dans une nouvelle instance identique.
        ''' </summary>
        ''' <returns>Une copie identique de cette instance sous la forme d'une nouvelle instance contenant une copie profonde de toutes les données de cette instance.</returns>
        ''' <remarks></remarks>
        Public Overloads Function Copy() As ControleLaitierFenbeLor Implements ICopyable(Of ControleLaitierFenbeLor).Copy
            Return DirectCast(MyBase.CopyCore(), ControleLaitierFenbeLor)
        End Function
#End Region

#Region " Implémentation de IProcessErrors "
        ''' <summary>
        ''' Contient la liste des erreurs détectées pendant la recherche de l'objet métier.
        ''' </summary>
        ''' <returns>Une liste d'instances de 'ProcessError' contenant chacune une erreur, ou une collection vide si aucune erreur n'a été détectée.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Errors() As ProcessErrorCollection Implements Process.Extractions.IProcessErrors.Errors
            Get
                Return _Errors
            End Get
        End Property

        ''' <summary>
        ''' Retourne une valeur indiquant si l'objet métier contient des erreurs de recherche, ou non.
        ''' </summary>
        ''' <returns>True si la propriété 'Errors' contient au moins une erreur, False dans le cas contraire.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HasErrors() As Boolean Implements Process.Extractions.IProcessErrors.HasErrors
            Get
                Return (_Errors.Count > 0)
            End Get
        End Property

        ''' <summary>
        ''' Retourne l'icone correspondant au statut d'erreur de cet objet métier.
        ''' </summary>
        ''' <returns>L'icone représentant le statut d'erreur de cet objet métier.</returns>
        ''' <remarks>Si aucune erreur n'est détectée sur l'objet métier, alors on retourne une icône vide. S'il y a au moins 1 erreur dans la liste d'erreurs de l'objet, alors on retourne une icône de couleur 'Rouge'.</remarks>
        Public ReadOnly Property ErrorIcon() As System.Drawing.Icon Implements Process.Extractions.IProcessErrors.ErrorIcon
            Get
                If HasErrors Then
                    Return My.Resources.Resources.DangerRouge
                Else
                    Return My.Resources.Resources.IconeVide
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre d'erreurs détectées pendant la recherche de l'objet métier.
        ''' </summary>
        ''' <returns>Le nombre d'erreurs présentes dans la propriété 'Errors'.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreErreurs() As Integer Implements Process.Extractions.IProcessErrors.NombreErreurs
            Get
                Return _Errors.Count
            End Get
        End Property

        ''' <summary>
        ''' Purge et rafraichit la collection d'erreurs de cet objet métier.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RefreshErrors() Implements Process.Extractions.IProcessErrors.RefreshErrors

            ' on met à jour les erreurs.
            Dim cr As String = Environment.NewLine
            ' Views are told that all four error properties change together, since they are all
            ' derived from _Errors.
            Me.OnPropertyChanging(New String() {"Errors", "HasErrors", "ErrorIcon", "NombreErreurs"})
            ' The list is rebuilt from scratch on each call, so an error disappears once its cause
            ' has been corrected.
            _Errors.Clear()

            ' A contract counts as open at period end when it has no end date or ends after the
            ' period. Two such contracts give error 2.
            Dim NbContratActif As Integer = (From c As ContratPeseeCL In _Contrats Where (c.DateFinContrat = Nothing OrElse c.DateFinContrat > _DtFinPeriode)).Count()

            ' Absence de contrats CL sur la période : erreur fatale (normalement impossible, on travaille uniquement avec des contrats)
            If _Contrats.Count = 0 Then
                ' Error codes are grouped: 1 to 6 for contracts, 11 and 12 for the holder and
                ' direct debit, 21 to 25 for passages, 31 to 34 for advice, 41 and 42 for FAM, and
                ' 51 and 52 for CETOMIR. Code 42 is shared by six messages.
                _Errors.Add(1, "Aucun contrat CL n'est actif sur la période.")
            End If

            ' Au moins deux contrats CL sont ouverts au même moment sur la période (l'un d'eux est fermé)
            If NbContratActif > 1 Then
                _Errors.Add(2, "Plusieurs contrats CL sont ouverts au même moment sur la période.")
            End If

            ' Un contrat CL a été ouvert (ou clos) en cours de période
            If _Contrats.Count = 1 Then
                ' With exactly one contract, its own dates are checked against the period. With
                ' zero contracts the other branch runs, finds no key and adds nothing more.
                Dim c As ContratPeseeCL = _Contrats(0)
                ' contrat ouvert en cours de période
                If c.DateDebutContrat > _DtDebPeriode Then
                    ' Reported when the contract starts after the first day of the period.
                    _Errors.Add(3, "Le contrat CL a été ouvert en cours de période. Date d'ouverture : {0}.", c.DateDebutContrat.ToShortDateString())
                End If

                ' contrat clos en cours de période 
                If c.ContratClos AndAlso c.DateFinContrat < _DtFinPeriode Then
                    ' The end date is only compared when the contract is closed, because AndAlso
                    ' skips it for an open contract.
                    _Errors.Add(4, "Le contrat CL se termine en cours de période. Date de clôture : {0}.", c.DateFinContrat.ToShortDateString())
                End If
            Else
                ' Plus d'un contrat trouvé : on vérifie si les contrats successifs sont similaires ou non (type de protocole et secteur) (on affiche l'erreur à chaque changement de protocole/secteur)
                ' On recherche le nombre de couples (typeprotocole;secteur) (texte du protocole + texte du secteur)
                Dim listeProto As New HashSet(Of String)
                ' Each contract gives a "protocol-sector" key. Two contracts with the same
                ' protocol but different sectors give two keys and raise error 5, as do two
                ' sectors with the same protocol.
                Dim texteProtoOld As String
                For Each contr As ContratPeseeCL In _Contrats
                    texteProtoOld = String.Format("{0}-{1}", contr.TypeProtocolePeseeCL, contr.Secteur)
                    If Not listeProto.Contains(texteProtoOld) Then
                        listeProto.Add(texteProtoOld)
                    End If
                Next contr
                ' The detail lists every contract, not only the ones that differ, so staff can see
                ' the whole sequence.
                If listeProto.Count > 1 Then
                    Dim sbCheck As New Text.StringBuilder
                    For Each contr As ContratPeseeCL In _Contrats
                        If contr.ContratClos Then
                            sbCheck.Append(cr & String.Format("Protocole {0}: {1} -> {2} / Agent : {3}", contr.LibelleTypeProtocolePeseeCL, contr.DateDebutContrat.ToShortDateString(), _
                                                              contr.DateFinContrat.ToShortDateString(), contr.Secteur))
                        Else
                            ' An open contract is shown with "../../...." in place of its end
                            ' date.
                            sbCheck.Append(cr & String.Format("Protocole {0}: {1} -> {2} / Agent : {3}", contr.LibelleTypeProtocolePeseeCL, contr.DateDebutContrat.ToShortDateString(), _
                                                              "../../....", contr.Secteur))
                        End If
                    Next contr

                    ' contrats successifs différents
                    _Errors.Add(5, "Il y a des contrats CL différents (protocole et/ou secteur) en cours de période. {0}", sbCheck.ToString())
                End If
            End If

            ' Erreur si un contrat CL a pour code nombre de traitement observés "N - Non renseigné" pendant la période
            For Each c As ContratPeseeCL In _Contrats
                If c.TypeProtocolePeseeCL = TypageProtocolePeseeCL.NonDefini Then
                    ' CInt(True) is -1 in Visual Basic, so Math.Abs shows the robot flag as 1 or
                    ' 0.
                    _Errors.Add(6, "Le type de protocole du contrat CL débutant le {0} n'est pas reconnu." & cr & "Détail : RespMesure='{1}'   NbTraiteObsv='{2}'   FreqPassage='{3}'   PresRobot='{4}' ", _
                                c.DateDebutContrat.ToShortDateString, c.ResponsableMesure, c.CodeNombreTraiteObserve, _
                                c.FrequencePassage, Math.Abs(CInt(c.PresenceRobot)))
                End If
            Next c

            ' Changement de détenteur en cours de période
            If _Cheptel.DateDebutActivite > _DtDebPeriode Then
                ' Reported when the current holder became active after the period had started.
                _Errors.Add(11, "Le cheptel a changé de détenteur au cours de la période. Le détenteur actuel est actif depuis le {0}.", _
                            _Cheptel.DateDebutActivite.ToShortDateString)
            End If

            ' Autorisation de prélèvement ouverte mais qui ne correspond pas au détenteur actif du cheptel (on teste que l'adhésion est valide en fin de période)
            Dim catPrest As CategoriePrestation = If(_CatPrest, CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "CLAIT"))
            Dim resExist As Integer = Lordaren.Facturation.Objets.AdhesionPrelAuto.GetCount(New IdentifiantTiers(_Cheptel.NumeroCheptel.Numero, _Cheptel.NumeroCheptel.TypeTiers), catPrest, _DtFinPeriode, True)
            ' resExist counts authorisations for the herd number and tiers type alone, while
            ' resValide uses the full herd identifier with its current holder. A non-zero first
            ' count with a zero second count means the authorisation belongs to another holder.
            Dim resValide As Integer = Lordaren.Facturation.Objets.AdhesionPrelAuto.GetCount(_Cheptel.NumeroCheptel, catPrest, _DtFinPeriode, True)
            If (resExist <> 0) And (resValide = 0) Then
                _Errors.Add(12, "Le cheptel '{0}' a une autorisation de prélèvement active pour le contrôle laitier, mais elle ne correspond pas au détenteur 'FR {1}' actif sur ce cheptel en fin de période. Par précaution, la prestation à facturer est initialisée en mode 'Facture'. Il faut corriger l'autorisation de prélèvement enregistrée et relancer la recherche pour repasser en mode 'Prélèvement'.", _Cheptel.FormattedNumeroTiers, _Cheptel.NumeroCheptel.NumeroDetenteur)
            End If

            ' L'élevage n'a pas de contrôle fait en cours de période 
            If _Controle1.IsEmpty And _Controle2.IsEmpty And _Controle3.IsEmpty Then
                ' All three slots are checked with And, which evaluates each side. This is fine
                ' because the slots are never Nothing.
                _Errors.Add(21, "Aucun contrôle n'a été trouvé pour la période prise en compte.")
            End If

            ' plus de 3 contrôles trouvés sur la période (Nota : on a été limités à 3 du côté Access pour l'extraction)
            If _Passages.Count > 3 Then
                ' Only the first three passages fill slots. Any more are ignored by the
                ' calculation and reported here.
                _Errors.Add(22, "Plus de 3 contrôles ont été trouvés pour la période prise en compte.")
            End If

            ' l'élevage a changé de type de contrats en cours de période 
            If _ContratDifferents Then
                ' Raised from the flag set in Calculer when the non-empty slots disagree on the
                ' protocol. The calculated protocol is then NonDefini.
                _Errors.Add(23, "Le type de protocole est différent entre les contrôles pris en compte.")
            End If

            ' au moins un contrôle recensé avec un nombre de vaches présentes égal à zéro
            If _ContratAvecZeroVP Then
                _Errors.Add(24, "Il y a au moins un contrôle sans vaches présentes dans la période.")
            End If

            ' au moins un contrôle dont le protocole ne correspond pas aux années en cours de la carte de service
            If _ProtocoleNonValide Then
                _Errors.Add(25, "Il y a au moins un contrôle dont le type de protocole n'est pas conforme avec la carte de service en vigueur au moment du passage.")
            End If

            ' Type de conseil non reconnu pour cette année-là 
            If _TypeConseilCalcule = TypageConseilCL.NonDefini Then
                _Errors.Add(31, "Le type de conseil <{0}> n'est pas reconnu.", _UL.LibelleTypeAdhesion)
            End If
            ' Le nombre de passages n'est pas cohérent avec l'adhésion reçue (hors traitement alterné 'Triple')
            If (_UL.NombrePassage <> _UL.ConseilNombrePassages) And (_TypeConseilCalcule <> TypageConseilCL.NonDefini) AndAlso _
               _UL.CodeNombreTraiteObserve <> "T" Then
                ' Raised when the UL's passage count differs from the count of its advice. It is
                ' skipped when the advice type is undefined (already error 31) and for the
                ' alternated protocol "T".
                _Errors.Add(32, "Le nombre de passages ({0}) prévu dans le conseil <{1}> est différent du nombre de passages ({2}) prévu dans le protocole de pesée <{3}> (Les protocoles alternés (T) sont ignorés dans ce test).", _UL.ConseilNombrePassages.ToNumberString(), _UL.LibelleTypeAdhesion, _UL.NombrePassage.ToNumberString(), LibelleTypeProtocoleCalcule)
            End If
            ' Le conseil n'est pas conforme avec la carte de service en viguer à cette période
            If _ConseilNonValide Then
                _Errors.Add(33, "Le type de conseil enregistré au niveau de l'UL ({0}) n'est pas conforme avec la carte de service en vigueur cette année.", _UL.LibelleTypeAdhesion)
            End If
            ' Le type de conseil trouvé est celui d'un élevage possèdant un conseil CL (conseil 'N' ou 'X' ou 'Y' ou 'Z'), mais le nombre de conseil calculé est nul
            If (_NbConseilCalcule <= 0) And Not _ConseilNonValide AndAlso _
               (_TypeConseilCalcule <> TypageConseilCL.AbsenceReconduction) AndAlso _
               (_TypeConseilCalcule <> TypageConseilCL.AdhIndiv) AndAlso _
               (_TypeConseilCalcule <> TypageConseilCL.Appui) AndAlso _
               (_TypeConseilCalcule <> TypageConseilCL.RemiseDonneesBdd) AndAlso _
               (_TypeConseilCalcule <> TypageConseilCL.NonDefini) Then
                ' Raised only for advice types that should carry an advice count, when no
                ' service-card error has been raised for them.
                _Errors.Add(34, "Il y a une incohérence entre la présence d'un conseil valide ({0}) et le nombre de conseil calculé ({1}).", LibelleTypeConseilCalcule, _NbConseilCalcule)
            End If

            ' Si on est en facturation de fin d'année (par l'UL), on fait un contrôle sur les subventions France Agrimer
            If _FacturationSpeciale Then

                ' si l'élevage figure dans les deux listes de subvention (plaine et montagne : INTERDIT)
                If _SubventionFamCalcule = TypeSubventionFam.PlaineMontagne Then
                    ' In FAM mode, a herd on both lists cannot be billed automatically.
                    _Errors.Add(41, "Impossible de déterminer la subvention France Agrimer à appliquer pour cet élevage car il est présent dans les 2 listes 'Plaine' et 'Montagne'.")
                End If

                ' impossible savoir si on doit faire une subvention plaine ou non
                If (_ConseilNonValide Or (_TypeConseilCalcule = TypageConseilCL.NonDefini)) And (SubventionFamCalcule = TypeSubventionFam.Plaine) Then
                    ' A FAM subsidy needs valid advice. These three checks differ only in the
                    ' subsidy case they report.
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Plaine', mais il ne reçoit aucun conseil ou le type de conseil n'est pas valide.")
                End If

                ' impossible savoir si on doit faire une subvention montagne ou non
                If (_ConseilNonValide Or (_TypeConseilCalcule = TypageConseilCL.NonDefini)) And (SubventionFamCalcule = TypeSubventionFam.Montagne) Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Montagne', mais il ne reçoit aucun conseil ou le type de conseil n'est pas valide.")
                End If

                ' impossible savoir si on doit faire une subvention Montagne & plaine ou non
                If (_ConseilNonValide Or (_TypeConseilCalcule = TypageConseilCL.NonDefini)) And (SubventionFamCalcule = TypeSubventionFam.PlaineMontagne) Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Plaine' et 'Montagne', mais il ne reçoit aucun conseil ou le type de conseil n'est pas valide.")
                End If

                ' cas où élevage déclaré en plaine, mais la quantité de conseil différent de "1"
                If (_NbConseilCalcule <> 1) And (SubventionFamCalcule = TypeSubventionFam.Plaine) Then
                    ' A FAM subsidy also requires exactly one advice. For example, a count of 0
                    ' from an Appui advice type gives this error.
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Plaine', mais la quantité de conseil facturée n'est pas égale à '1'.")
                End If

                ' cas où élevage déclaré en montagne, mais la quantité de conseil différent de "1"
                If (_NbConseilCalcule <> 1) And (SubventionFamCalcule = TypeSubventionFam.Montagne) Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Montagne', mais la quantité de conseil facturée n'est pas égale à '1'.")
                End If

                ' cas où élevage déclaré en montagne et plaine, mais la quantité de conseil différent de "1"
                If (_NbConseilCalcule <> 1) And (SubventionFamCalcule = TypeSubventionFam.PlaineMontagne) Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Plaine' et 'Montagne', mais la quantité de conseil facturée n'est pas égale à '1'.")
                End If

            End If

            ' Option CETOMIR (onglet ABCL) ouverte en cours de période (avertissement)
            ' Option CETOMIR (onglet ABCL) fermée en cours de période (avertissement)
            Dim listeCetomir As OptionAboCLCollection = OptionAboCLCollection.Load(_NumeroCheptel, DateDebutPeriode, DateFinPeriode)
            ' Options are loaded over the whole period, so one opened or closed during the month
            ' shows up even when it is absent at period end.
            For Each abo As OptionAboCL In listeCetomir
                If abo.EstCetomir Then
                    ' Reported when the option starts after the first day of the period.
                    If abo.DateDebutAbonnement > _DtDebPeriode Then
                        _Errors.Add(51, "Un service valide pour une facturation CETOMIR a été ouvert en cours de période ({0} - {1} -> {2}). Veuillez vérifier s'il y a lieu de désactiver la facturation CETOMIR.", abo.CodeService, abo.LibelleDateDebutAbonnement, abo.LibelleDateFinAbonnement)
                    End If
                    ' An unset end date means an open-ended option, so only a real end date before
                    ' the last day of the period is reported.
                    If (abo.DateFinAbonnement <> Nothing) AndAlso (abo.DateFinAbonnement < _DtFinPeriode) Then
                        _Errors.Add(52, "Un service valide pour une facturation CETOMIR a été fermé en cours de période ({0} - {1} -> {2}). Veuillez vérifier s'il y a lieu d'activer la facturation CETOMIR", abo.CodeService, abo.LibelleDateDebutAbonnement, abo.LibelleDateFinAbonnement)
                    End If
                End If
            Next abo

            ' on termine en levant un évènement pour que la vue soit actualisée.
            Me.OnPropertyChanged(New String() {"Errors", "HasErrors", "ErrorIcon", "NombreErreurs"})
        End Sub
#End Region

#Region " Support de rechargement d'un simple DataRow [caché] "
        ''' <summary>
        ''' Support de rechargement d'un simple DataRow
        ''' </summary>
        ''' <value>Le DataRow correspondant à cette instance, relu dans la source de données</value>
        ''' <remarks></remarks>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' This entity is only built by its constructor and cannot be reloaded from a
                ' single row.
                Me.ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Remplit cette instance depuis le data row spécifié
        ''' </summary>
        ''' <param name="dRow">DataRow à utiliser pour le chargement</param>
        ''' <param name="rowPosition">Position de la ligne chargée</param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            ' Loading from a DataRow is refused for the same reason.
            Throw New NotSupportedException("L'objet '" & Me.GetType().Name & "' ne prend pas en charge la fonction 'FillEntityFromDataRow(dRow As DataRow)'.")
        End Sub
#End Region

#Region " Méthodes & propriétés "

#Region " Common "
        ''' <summary>
        ''' Identité lisible de l'entité deieu, contenant une représentation lisible de la clé unique de cette entité.
        ''' </summary>
        ''' <value>La représentation lisible de l'identité unique de cette entité.</value>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The identity string comes from the herd identifier, shown as an
                ' IdentifiantTiers.
                Return DirectCast(Me.NumeroCheptel, IdentifiantTiers).ToString()
            End Get
        End Property

        ''' <summary>
        ''' Type de l'entité métier, chaîne lisible décrivant le type d'entité métier représentée par cette instance.
        ''' </summary>
        ''' <value>La chaîne de description lisible décrivant le type de l'entité métier.</value>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Cheptel à facturer en Contrôle Laitier"
            End Get
        End Property

        ''' <summary>
        ''' Retourne le tiers correspondant à cet objet métier.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Une instance de la classe 'Cheptel' correspondant au cheptel traité pour cet objet métier</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Tiers() As InterServices.Objets.Tiers
            Get
                Return _Cheptel
            End Get
        End Property

        ''' <summary>
        ''' Le numéro du cheptel pour ce traitement
        ''' </summary>
        ''' <value>Une instance de la classe 'IdentifiantCheptel' identifiant le cheptel associé à cet objet métier</value>
        ''' <returns>Numéro de bovin concerné pour cet objet métier</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                ' This reads the identifier through _Cheptel, not the copy kept in _NumeroCheptel.
                ' Both come from the same herd at construction.
                If _Cheptel Is Nothing Then
                    Return Nothing
                End If
                Return _Cheptel.NumeroCheptel
            End Get
        End Property

        ''' <summary>
        ''' Le nom de l'éleveur pour ce traitement
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nom de l'éleveur pour ce traitement</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NomEleveur() As String
            Get
                If _Cheptel Is Nothing Then
                    Return String.Empty
                Else
                    Return DirectCast(_Cheptel, InterServices.Objets.Tiers).Denomination
                End If
            End Get
        End Property

        ''' <summary>
        ''' Nom de la commune du cheptel pour ce traitement
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nom de la commune du cheptel pour ce traitement</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Commune() As String
            Get
                If _Cheptel Is Nothing Then
                    Return String.Empty
                Else
                    Return DirectCast(_Cheptel, InterServices.Objets.Tiers).Commune
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de contrat CL du cheptel pour la période recherchée.
        ''' </summary>
        ''' <value>Le nombre de contrats CL pour le cheptel traité pour la période choisie.</value>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreContratsPeriode() As Integer
            Get
                If _Contrats IsNot Nothing Then
                    Return _Contrats.Count
                End If
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Période à facturer pour ce cheptel et ce numéro d'UL (mois de traitement).
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le mois traité par ce passage</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Periode() As String
            Get
                Return _Periode
            End Get
        End Property

        ''' <summary>
        ''' Retourne la date de début de la période à facturer pour ce cheptel et cette UL.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le premier jour de la période à facturer pour cet élevage sur ce département.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DateDebutPeriode() As Date
            Get
                Return _DtDebPeriode
            End Get
        End Property

        ''' <summary>
        ''' Retourne la date de fin de la période à facturer pour ce cheptel et cette UL.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le dernier jour de la période à facturer pour cet élevage sur ce département.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DateFinPeriode() As Date
            Get
                Return _DtFinPeriode
            End Get
        End Property

        ''' <summary>
        ''' Retourne la collection de tous les contrôles trouvés pour ce cheptel pendant la période choisie, triés par date de contrôle.
        ''' </summary>
        ''' <value></value>
        ''' <returns>La liste de tous les contrôles faits au cheptel pendant la période choisie (du plus ancien au plus récent), ou Nothing dans le cas où il n'y a aucun contrôle sur la période choisie.</returns>
        ''' <remarks>Les contrôles peuvent être étrangers à l'UL, donc pas forcément à facturer.</remarks>
        Public ReadOnly Property Passages() As RefletCLCollection
            Get
                Return _Passages
            End Get
        End Property
#End Region

#Region " Informations passages "
        ''' <summary>
        ''' Nombre de passages du contrôleur laitier dans l'élevage pendant cette période
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombrePassages() As Integer
            Get
                If _Passages IsNot Nothing Then
                    Return _Passages.Count
                End If
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' La date du passage #1
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DatePassage1() As Date
            Get
                Return _Controle1.DateControle
            End Get
        End Property

        ''' <summary>
        ''' La date du passage #1, sous forme de chaîne de caractère
        ''' </summary>
        ''' <value></value>
        ''' <returns>La date du passage #1</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Date)> _
        Public Property LibelleDatePassage1() As String
            Get
                Return _Controle1.LibelleDateControle
            End Get
            Set(ByVal value As String)
                ' A blank entry clears the date, which empties the slot and reruns the calculation
                ' through the slot's Changed event.
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle1.DateControle = Nothing
                    Exit Property
                End If
                Dim dtValue As Date
                ' Parsing uses the current culture. An unparsable entry clears the date, unlike
                ' the cow count, and a date outside the period is also cleared by the slot.
                If Date.TryParse(value.Trim, dtValue) Then
                    _Controle1.DateControle = dtValue
                Else
                    _Controle1.DateControle = Nothing
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le type de protocole pour le passage #1 (dépend du contrat en cours).
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de protocole du passage #1 calculé en fonction de la date de contrôle et du contrat en cours sur cette période.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ProtocolePassage1() As TypageProtocolePeseeCL
            Get
                Return _Controle1.TypeProtocole
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de protocole sous forme de libellé pour le passage #1 (dépend du contrat en cours).
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le libellé du type de protocole du passage #1 calculé en fonction de la date de contrôle et du contrat en cours sur cette période.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleProtocolePassage1() As String
            Get
                Return _Controle1.LibelleTypeProtocole
            End Get
        End Property

        ''' <summary>
        ''' Nombre de vaches présentes constaté lors du passage #1
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes constaté lors du passage #1, ou zéro si aucun passage n'a été trouvé à cette date.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreVPPassage1() As Integer
            Get
                Return _Controle1.NombreVachesPresentes
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de vache présentes lors du passage #1 sous forme de chaîne de caractères.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes sous forme de chaîne de caractères lors du passage #1.</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Integer)> _
        Public Property LibelleNombreVPPassage1() As String
            Get
                Return _Controle1.LibelleNombreVachesPresentes
            End Get
            Set(ByVal value As String)
                ' Blank sets the count to 0, but the slot keeps its date and stays non-empty.
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle1.NombreVachesPresentes = 0
                    Exit Property
                End If
                Dim numValue As Integer
                ' An unparsable entry leaves the count unchanged.
                If Integer.TryParse(value.Trim, numValue) Then
                    _Controle1.NombreVachesPresentes = numValue
                End If
            End Set
        End Property

        ''' <summary>
        ''' Indique si on a un vrai passage enregistré sous forme de contrôle laitier pour le passage #1.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si on a un vrai passage trouvé pour cet élevage pendant la période prise en compte, False dans le cas contraire.</returns>
        ''' <remarks>La propriété est redondante avec les propriétés 'DatePassage1','ProtocolePassage1' et 'NombreVPPassage1' mais donne un autre point de vue.</remarks>
        Public ReadOnly Property IsEmptyPassage1() As Boolean
            Get
                Return _Controle1.IsEmpty
            End Get
        End Property

        ''' <summary>
        ''' La date du passage #2
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DatePassage2() As Date
            Get
                Return _Controle2.DateControle
            End Get
        End Property

        ''' <summary>
        ''' La date du passage #2, sous forme de chaîne de caractère
        ''' </summary>
        ''' <value></value>
        ''' <returns>La date du passage #2</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Date)> _
        Public Property LibelleDatePassage2() As String
            Get
                Return _Controle2.LibelleDateControle
            End Get
            Set(ByVal value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle2.DateControle = Nothing
                    Exit Property
                End If
                Dim dtValue As Date
                If Date.TryParse(value.Trim, dtValue) Then
                    _Controle2.DateControle = dtValue
                Else
                    _Controle2.DateControle = Nothing
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le type de protocole pour le passage #2 (dépend du contrat en cours).
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de protocole du passage #2 calculé en fonction de la date de contrôle et du contrat en cours sur cette période.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ProtocolePassage2() As TypageProtocolePeseeCL
            Get
                Return _Controle2.TypeProtocole
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de protocole sous forme de libellé pour le passage #2 (dépend du contrat en cours).
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le libellé du type de protocole du passage #2 calculé en fonction de la date de contrôle et du contrat en cours sur cette période.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleProtocolePassage2() As String
            Get
                Return _Controle2.LibelleTypeProtocole
            End Get
        End Property

        ''' <summary>
        ''' Nombre de vaches présentes constaté lors du passage #2
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes constaté lors du passage #2, ou zéro si aucun passage n'a été trouvé à cette date.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreVPPassage2() As Integer
            Get
                Return _Controle2.NombreVachesPresentes
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de vache présentes lors du passage #2 sous forme de chaîne de caractères.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes sous forme de chaîne de caractères lors du passage #2.</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Integer)> _
        Public Property LibelleNombreVPPassage2() As String
            Get
                Return _Controle2.LibelleNombreVachesPresentes
            End Get
            Set(ByVal value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle2.NombreVachesPresentes = 0
                    Exit Property
                End If
                Dim numValue As Integer
                If Integer.TryParse(value.Trim, numValue) Then
                    _Controle2.NombreVachesPresentes = numValue
                End If
            End Set
        End Property

        ''' <summary>
        ''' Indique si on a un vrai passage enregistré sous forme de contrôle laitier pour le passage #2.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si on a un vrai passage trouvé pour cet élevage pendant la période prise en compte, False dans le cas contraire.</returns>
        ''' <remarks>La propriété est redondante avec les propriétés 'DatePassage2','ProtocolePassage2' et 'NombreVPPassage2' mais donne un autre point de vue.</remarks>
        Public ReadOnly Property IsEmptyPassage2() As Boolean
            Get
                Return _Controle2.IsEmpty
            End Get
        End Property

        ''' <summary>
        ''' La date du passage #3
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DatePassage3() As Date
            Get
                Return _Controle3.DateControle
            End Get
        End Property

        ''' <summary>
        ''' La date du passage #3, sous forme de chaîne de caractère
        ''' </summary>
        ''' <value></value>
        ''' <returns>La date du passage #3</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Date)> _
        Public Property LibelleDatePassage3() As String
            Get
                Return _Controle3.LibelleDateControle
            End Get
            Set(ByVal value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle3.DateControle = Nothing
                    Exit Property
                End If
                Dim dtValue As Date
                If Date.TryParse(value.Trim, dtValue) Then
                    _Controle3.DateControle = dtValue
                Else
                    _Controle3.DateControle = Nothing
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le type de protocole pour le passage #3 (dépend du contrat en cours).
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de protocole du passage #3 calculé en fonction de la date de contrôle et du contrat en cours sur cette période.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ProtocolePassage3() As TypageProtocolePeseeCL
            Get
                Return _Controle3.TypeProtocole
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de protocole sous forme de libellé pour le passage #3 (dépend du contrat en cours).
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le libellé du type de protocole du passage #3 calculé en fonction de la date de contrôle et du contrat en cours sur cette période.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleProtocolePassage3() As String
            Get
                Return _Controle3.LibelleTypeProtocole
            End Get
        End Property

        ''' <summary>
        ''' Nombre de vaches présentes constaté lors du passage #3
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes constaté lors du passage #3, ou zéro si aucun passage n'a été trouvé à cette date.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreVPPassage3() As Integer
            Get
                Return _Controle3.NombreVachesPresentes
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de vache présentes lors du passage #3 sous forme de chaîne de caractères.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes sous forme de chaîne de caractères lors du passage #3.</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Integer)> _
        Public Property LibelleNombreVPPassage3() As String
            Get
                Return _Controle3.LibelleNombreVachesPresentes
            End Get
            Set(ByVal value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle3.NombreVachesPresentes = 0
                    Exit Property
                End If
                Dim numValue As Integer
                If Integer.TryParse(value.Trim, numValue) Then
                    _Controle3.NombreVachesPresentes = numValue
                End If
            End Set
        End Property

        ''' <summary>
        ''' Indique si on a un vrai passage enregistré sous forme de contrôle laitier pour le passage #3.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si on a un vrai passage trouvé pour cet élevage pendant la période prise en compte, False dans le cas contraire.</returns>
        ''' <remarks>La propriété est redondante avec les propriétés 'DatePassage3','ProtocolePassage3' et 'NombreVPPassage3' mais donne un autre point de vue.</remarks>
        Public ReadOnly Property IsEmptyPassage3() As Boolean
            Get
                Return _Controle3.IsEmpty
            End Get
        End Property

        ''' <summary>
        ''' Retourne la liste des contrôles correctement triés par date sous forme d'une chaîne AVEC "Date (Nombre vaches présentes) - Date (Nombre vaches présentes) ..."
        ''' </summary>
        ''' <value></value>
        ''' <returns>La liste de tous les contrôles sous forme de chaine de caractere</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleListeControles() As String
            Get
                Dim resultat As String = String.Empty
                ' Only non-empty slots are listed, and each is followed by " - ".
                If Not _Controle1.IsEmpty Then
                    resultat &= _Controle1.LibelleComplet & " - "
                End If
                If Not _Controle2.IsEmpty Then
                    resultat &= _Controle2.LibelleComplet & " - "
                End If
                If Not _Controle3.IsEmpty Then
                    resultat &= _Controle3.LibelleComplet & " - "
                End If
                ' The result reads "<slot 1> - <slot 2> - Moy: 40.66 Fact: 40.66", with N2
                ' formatting in the current culture.
                resultat &= String.Format("Moy: {0:N2} Fact: {1:N2}", _NbVachesMoyenne, _NbVachesFacturees)
                Return resultat
            End Get
        End Property
#End Region

#Region " Informations variables calculées "
        ''' <summary>
        ''' Retourne la moyenne du nombre de vache présentes trouvées lors du / des passages pendant la période, sous forme de chaîne de caractères.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes moyenne sous forme de chaîne de caractères (format français)</returns>
        ''' <remarks>La propriété formate la moyenne en limitant le nombre de chiffres après la virgule à 2.</remarks>
        <SortType(GallaTor.Objets.Core.SortType.Decimal)> _
        Public ReadOnly Property LibelleNombreVachesMoyenne() As String
            Get
                Return _NbVachesMoyenne.ToNumberString(2)
            End Get
        End Property

        ''' <summary>
        ''' Retourne la moyenne du nombre de vache présentes trouvées lors du / des passages pendant la période.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes moyenne calculé sur l'ensemble des passages.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreVachesMoyenne() As Decimal
            Get
                Return _NbVachesMoyenne
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de vaches présentes à facturer, sous forme de chaîne de caractères.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vache présentes à facturer sous forme de chaîne de caractères (format français)</returns>
        ''' <remarks>La propriété formate la moyenne en limitant le nombre de chiffres après la virgule à 2.</remarks>
        <SortType(GallaTor.Objets.Core.SortType.Decimal)> _
        Public Property LibelleNombreVachesFacturees() As String
            Get
                Return _NbVachesFacturees.ToNumberString(2)
            End Get
            Set(ByVal value As String)
                ' An empty entry counts as 0, which also switches the advice reduction off.
                If String.IsNullOrEmpty(value) Then
                    value = "0"
                End If
                Dim numValue As Decimal
                ' Parsing uses the current culture. An unparsable entry leaves the billed cow
                ' count unchanged.
                If Decimal.TryParse(value, numValue) Then
                    If Not Equals(_TypeProtocoleFacture, value) Then
                        Me.OnPropertyChanging(New String() {"NombreVachesFacturees", "LibelleNombreVachesFacturees"})
                        _NbVachesFacturees = numValue
                        Me.OnPropertyChanged(New String() {"NombreVachesFacturees", "LibelleNombreVachesFacturees"})
                    End If
                End If
                ' The reduction is recomputed on every assignment, even when parsing fails. The
                ' billed count is overwritten by the average the next time Calculer runs.
                CheckReductionConseil(_DtFinPeriode)
            End Set
        End Property

        ''' <summary>
        ''' Retourne le nombre de vaches présentes qu'il faut facturer.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de vaches présentes à facturer.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreVachesFacturees() As Decimal
            Get
                Return _NbVachesFacturees
            End Get
        End Property

        ''' <summary>
        ''' Indique si ce contrôle est à facturer 'SP' (pas facturé cette fois) ou non
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si le contrôle ne sera PAS facturé (SP), False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public Property SansPesee() As Boolean
            Get
                Return _SansPesee
            End Get
            Set(ByVal value As Boolean)
                ' This flag is never set by Calculer, so a slot edit does not reset it.
                If Not Equals(_SansPesee, value) Then
                    Me.OnPropertyChanging(New String() {"SansPesee"})
                    _SansPesee = value
                    Me.OnPropertyChanged(New String() {"SansPesee"})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne ou définit un commentaire attaché à ce contrôle
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le commentaire saisi par l'utilisateur</returns>
        ''' <remarks>Ce commentaire est destiné à l'utilisateur, pour expliquer la raison du changement du nombre de vaches présentes, ou pour transmettre des informations à l'élevage, ou à l'ALERS</remarks>
        Public Property Commentaire() As String
            Get
                Return _Commentaire
            End Get
            Set(ByVal value As String)
                _Commentaire = value
            End Set
        End Property
#End Region

#Region " Informations communes "

        ''' <summary>
        ''' Indique si le complément Ballmann est activé ou non sur la période en cours.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si le complément Ballmann est actif en fin de période, False dans le cas contraire.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BallmannExemptCotisationBase() As Boolean
            Get
                Return _BallmannExemptCotisationBase
            End Get
        End Property

        ''' <summary>
        ''' Indique si le complément BADCO est activé ou non sur la période en cours.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si le complément BADCO est actif en fin de période, False dans le cas contraire.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BallmannDemiCotisationBase() As Boolean
            Get
                Return _BallmannDemiCotisationBase
            End Get
        End Property

        ''' <summary>
        ''' Indique si le complément PRXLO est activé ou non sur la période en cours.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si le complément PRXLO est actif en fin de période, False dans le cas contraire.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ExemptLocationPreleveurRobot() As Boolean
            Get
                Return _ExemptLocationPreleveurRobot
            End Get
        End Property

        ''' <summary>
        ''' Indique si le complément DPRLO est activé ou non sur la période en cours.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si le complément DPRLO est actif en fin de période, False dans le cas contraire.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DemiLocationPreleveurRobot() As Boolean
            Get
                Return _DemiLocationPreleveurRobot
            End Get
        End Property

        ''' <summary>
        ''' Type de prestation à facturer pour cette UL ('F' : Facture, 'P' : prélèvement).
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TypeFacture() As String
            Get
                Return _TypeFacture
            End Get
        End Property

        ''' <summary>
        ''' Type de prestation à facturer pour cette UL, sous forme de chaîne de caractère ('Facture' : Facture, 'Prélèvement' : prélèvement).
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleTypeFacture() As String
            Get
                Return _LibelleTypeFacture
            End Get
        End Property

        ''' <summary>
        ''' Retourne le secteur du contrôle laitier.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SecteurCL() As String
            Get
                Return _Secteur
            End Get
        End Property

#End Region

#Region " Facturation d'un contrôle laitier "

        ''' <summary>
        ''' Retourne le type de protocole à facturer (dépend de la date de passage en cours de période).
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de bemol à facturer calculé sur la période et la date de passage.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TypeProtocoleCalcule() As TypageProtocolePeseeCL
            Get
                Return _TypeProtocoleCalcule
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de protocole sous forme de libellé pour le type de protocole à facturer à l'élevage.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le libellé du type protocole à facturer calculé en fonction de la date de contrôle et du contrat en cours sur cette période.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleTypeProtocoleCalcule() As String
            Get
                ' The label comes from the parameterless dictionary, which does not depend on the
                ' year. A value missing from it shows "## ERROR ##".
                Dim dico As New TypeProtocolePeseeCLDictionary()
                If Not dico.ContainsKey(_TypeProtocoleCalcule) Then
                    Return "## ERROR ##"
                End If
                Return dico(_TypeProtocoleCalcule)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de protocole pour le contrôle laitier à facturer.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de protocole pour la facture des contrôles laitiers de l'élevage calculé sur la période.</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Numeric)> _
        Public Property TypeProtocoleFacture() As TypageProtocolePeseeCL
            Get
                Return _TypeProtocoleFacture
            End Get
            Set(ByVal value As TypageProtocolePeseeCL)
                If Not Equals(_TypeProtocoleFacture, value) Then
                    Me.OnPropertyChanging(New String() {"TypeProtocoleFacture"})
                    _TypeProtocoleFacture = value
                    Me.OnPropertyChanged(New String() {"TypeProtocoleFacture"})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le type de conseil à facturer.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de conseil à facturer calculé.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TypeConseilCalcule() As TypageConseilCL
            Get
                Return _TypeConseilCalcule
            End Get
        End Property

        ''' <summary>
        ''' Retourne si pas de conseil et pas associé à une adhésion active
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si l'élevage n'est associé à aucune adhésion avec conseil actif, False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AbsenceConseilCalcule() As Boolean
            Get
                ' Unlike the zero-count rule in Calculer, RemiseDonneesBdd and NonDefini are not
                ' counted as absence of advice here.
                Return ((_TypeConseilCalcule = TypageConseilCL.AbsenceReconduction) Or (_TypeConseilCalcule = TypageConseilCL.AdhIndiv) Or (_TypeConseilCalcule = TypageConseilCL.Appui))
            End Get
        End Property

        ''' <summary>
        ''' Retourne le libellé du type de conseil à facturer.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le libellé du type de conseil à facturer calculé.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleTypeConseilCalcule() As String
            Get
                Dim dico As New TypeConseilCLDictionary()
                If Not dico.ContainsKey(_TypeConseilCalcule) Then
                    Return "## ERROR ##"
                End If
                Return dico(_TypeConseilCalcule)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de conseil à facturer.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de conseil à facturer calculé.</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Numeric)> _
        Public Property TypeConseilFacture() As TypageConseilCL
            Get
                Return _TypeConseilFacture
            End Get
            Set(ByVal value As TypageConseilCL)
                If Not Equals(_TypeConseilFacture, value) Then
                    Me.OnPropertyChanging(New String() {"TypeConseilFacture"})
                    _TypeConseilFacture = value
                    Me.OnPropertyChanged(New String() {"TypeConseilFacture"})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le type de subvention France Agrimer pour ce cheptel (pas de subvention, subvention plaine, montagne ou plaine+montagne)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de subvention France Agrimer proposé pour ce cheptel</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SubventionFamCalcule() As TypeSubventionFam
            Get
                Return _SubventionFamCalcule
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de subvention France Agrimer pour ce cheptel (pas de subvention, subvention plaine, montagne ou plaine+montagne), sous forme de libellé
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de subvention France Agrimer proposé pour ce cheptel, sous forme de libellé</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleSubventionFamCalcule() As String
            Get
                Return TypeSubventionFamConverter.ToLibelle(_SubventionFamCalcule)
            End Get
        End Property

        ''' <summary>
        ''' Retourne ou définit le type de subvention France Agrimer choisi pour ce cheptel (pas de subvention, subvention plaine, montagne ou plaine+montagne)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le type de subvention France Agrimer appliqué à ce cheptel</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Numeric)> _
        Public Property SubventionFamFacture() As TypeSubventionFam
            Get
                Return _SubventionFAMFacture
            End Get
            Set(ByVal value As TypeSubventionFam)
                If Not Equals(_SubventionFAMFacture, value) Then
                    Me.OnPropertyChanging(New String() {"SubventionFamFacture"})
                    _SubventionFAMFacture = value
                    Me.OnPropertyChanged(New String() {"SubventionFamFacture"})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne si l'élevage fait l'objet d'une location du préleveur automatique ou non
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si l'élevage est calculé comme ayant une location de préleveur automatique, False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LocationPreleveurRobotCalcule() As Boolean
            Get
                Return _LocationPreleveurRobotCalcule
            End Get
        End Property

        ''' <summary>
        ''' Retourne ou définit si l'élevage fait l'objet d'une location du préleveur automatique ou non
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si l'élevage a une location de préleveur automatique, False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public Property LocationPreleveurRobot() As Boolean
            Get
                Return _LocationPreleveurRobot
            End Get
            Set(ByVal value As Boolean)
                If Not Equals(_LocationPreleveurRobot, value) Then
                    Me.OnPropertyChanging(New String() {"LocationPreleveurRobot"})
                    _LocationPreleveurRobot = value
                    Me.OnPropertyChanged(New String() {"LocationPreleveurRobot"})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le nombre de cotisations de base pour ce contrôle (en fonction de la carte de service en vigueur)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de cotisations de base (>=0)</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreCotisationBase() As Decimal
            Get
                Return _NbCotBase
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de cotisations de base calculé pour ce contrôle (en fonction de la carte de service en vigueur et des compléments d'abonnement)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de cotisations de base calculé (>=0)</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreCotisationBaseCalcule() As Decimal
            Get
                Dim nb As Decimal
                ' The exemption takes precedence over the half fee. With both complements active
                ' the count is 0, with only the half fee it is 0.5, and otherwise it is 1.
                ' Calculer copies this value into the billed count.
                If _BallmannExemptCotisationBase Then
                    nb = 0
                ElseIf _BallmannDemiCotisationBase Then
                    nb = 0.5D
                Else
                    nb = 1
                End If
                Return nb
            End Get
        End Property

        ''' <summary>
        ''' Retourne ou définit le nombre de cotisations de base facturées pour ce contrôle (en fonction de la carte de service en vigueur), sous forme de libellé
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de cotisations de base (>=0)</returns>
        ''' <remarks>On devrait normalement avoir : 0 si Minerale Forage (GHOST), ou 1 si Muratet, Ballmann ou Piertriq</remarks>
        <SortType(GallaTor.Objets.Core.SortType.Decimal)> _
        Public Property LibelleNombreCotisationBase() As String
            Get
                Return _NbCotBase.ToNumberString(2)
            End Get
            Set(ByVal value As String)
                ' An empty entry counts as 0. Parsing uses the current culture, and an unparsable
                ' entry leaves the count unchanged.
                If String.IsNullOrEmpty(value) Then
                    value = "0"
                End If
                Dim numValue As Decimal
                If Decimal.TryParse(value, numValue) Then
                    If Not Equals(_NbCotBase, value) Then
                        Me.OnPropertyChanging(New String() {"NombreCotisationBase", "LibelleNombreCotisationBase"})
                        _NbCotBase = numValue
                        Me.OnPropertyChanged(New String() {"NombreCotisationBase", "LibelleNombreCotisationBase"})
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le nombre de conseils calculés pour le contrôle laitier
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de conseils calculé de ce contrôle (>=0)</returns>
        ''' <remarks>Il s'agit du nombre de conseils calculés par VANEA. La valeur peut être changée par l'utilisateur pour l'opération de facturation</remarks>
        Public ReadOnly Property NombreConseilCalcule() As Decimal
            Get
                Return _NbConseilCalcule
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de conseils calculés pour le contrôle laitier, sous forme de libellé
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de conseils calculé de ce contrôle, sous forme de libellé (>=0)</returns>
        ''' <remarks>Il s'agit du nombre de conseils calculés par VANEA. La valeur peut être changée par l'utilisateur pour l'opération de facturation</remarks>
        <SortType(GallaTor.Objets.Core.SortType.Decimal)> _
        Public ReadOnly Property LibelleNombreConseilCalcule() As String
            Get
                Return _NbConseilCalcule.ToNumberString(2)
            End Get
        End Property

        ''' <summary>
        ''' Retourne si ce conseil est éligible à une réduction de prix
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si la réduction est applicable, False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AvecReductionConseil() As Boolean
            Get
                Return _AvecReducConseil
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de conseils facturés pour le contrôle laitier
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de conseils facturés pour ce contrôle (>=0)</returns>
        ''' <remarks>Il s'agit du nombre de conseils calculés par VANEA. La valeur peut être changée par l'utilisateur pour l'opération de facturation</remarks>
        Public ReadOnly Property NombreConseilFacture() As Decimal
            Get
                Return _NbConseilFacture
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de conseils facturés pour le contrôle laitier, sous forme de libellé
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de conseils facturés de ce contrôle, sous forme de libellé (>=0)</returns>
        ''' <remarks>Il s'agit du nombre de conseils calculés par VANEA. La valeur peut être changée par l'utilisateur pour l'opération de facturation</remarks>
        <SortType(GallaTor.Objets.Core.SortType.Decimal)> _
        Public Property LibelleNombreConseilFacture() As String
            Get
                Return _NbConseilFacture.ToNumberString(2)
            End Get
            Set(ByVal value As String)
                If String.IsNullOrEmpty(value) Then
                    value = "0"
                End If
                Dim numValue As Decimal
                If Decimal.TryParse(value, numValue) Then
                    If Not Equals(_NbConseilFacture, value) Then
                        Me.OnPropertyChanging(New String() {"NombreConseilFacture", "LibelleNombreConseilFacture"})
                        _NbConseilFacture = numValue
                        Me.OnPropertyChanged(New String() {"NombreConseilFacture", "LibelleNombreConseilFacture"})
                    End If

                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le nombre de location du préleveur à facturer
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de location du préleveur facturé (>=0)</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreLocationPreleveurRobot() As Decimal
            Get
                Return _NbLocationPreleveurRobot
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de location du préleveur qui devrait être facturé (on ne prend en compte que les compléments d'abonnements pour le calcul ici)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le nombre de location du préleveur calculé pour ce contrôle laitier (>=0)</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreLocationPreleveurRobotCalcule() As Decimal
            Get
                Dim nb As Decimal
                ' No rental is billed when the PRXLO exemption is active or no rental was
                ' calculated. The exemption wins over any half rate.
                If Me._ExemptLocationPreleveurRobot Or (Not Me._LocationPreleveurRobotCalcule) Then
                    nb = 0
                ElseIf _BallmannDemiCotisationBase Or Me._DemiLocationPreleveurRobot Then
                    nb = 0.5D
                Else
                    nb = 1
                End If
                Return nb
            End Get
        End Property

        ''' <summary>
        ''' Retourne ou définit le nombre de location de préleveur à facturer, sous forme de libellé
        ''' </summary>
        ''' <returns>Le nombre de location de préleveur, sous forme de chaîne de caractère (format français, sans simbole décimal) (>=0)</returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Decimal)> _
        Public Property LibelleNombreLocationPreleveurRobot() As String
            Get
                Return _NbLocationPreleveurRobot.ToNumberString(2)
            End Get
            Set(ByVal value As String)
                ' An empty entry counts as 0, and an unparsable one leaves the count unchanged.
                ' Calculer recomputes this count on the next slot edit.
                If String.IsNullOrEmpty(value) Then
                    value = "0"
                End If
                Dim numValue As Decimal
                If Decimal.TryParse(value, numValue) Then
                    If Not Equals(_TypeProtocoleFacture, value) Then
                        Me.OnPropertyChanging(New String() {"NombreLocationPreleveurRobot", "NombreLocationPreleveurRobotCalcule"})
                        _NbLocationPreleveurRobot = numValue
                        Me.OnPropertyChanged(New String() {"NombreLocationPreleveurRobot", "NombreLocationPreleveurRobotCalcule"})
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne la ligne concernant l'adhésion CETOMIR (provenant de l'onglet AbCL) à la fin de cette période (si elle a été trouvée), Nothing si elle n'a pas été trouvée.
        ''' </summary>
        ''' <value></value>
        ''' <returns>La ligne de l'abonnement CETOMIR valide à la fin de la période, ou Nothing si aucune adhésion n'a été trouvée (fermée avant la fin de période) ou non présente.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Cetomir() As OptionAboCL
            Get
                Return _CetomirFinPeriode
            End Get
        End Property

        ''' <summary>
        ''' Retourne le code service de l'abonnement CETOMIR si une adhésion est présente à la fin de cette période sur ce cheptel pour l'UL considérée. Chaîne vide dans le cas contraire.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le code service de l'abonnement CETOMIR pour la fin de la période, ou chaine vide si aucune option CETOMIR </returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CodeServiceCetomir() As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                Else
                    Return _CetomirFinPeriode.CodeService
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne le libellé du service de l'abonnement CETOMIR si une adhésion est présente à la fin de cette période sur ce cheptel pour l'UL considérée. Chaîne vide dans le cas contraire.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le libellé du service de l'abonnement CETOMIR pour la fin de la période, ou chaine vide si aucune option CETOMIR </returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleServiceCetomir() As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                Else
                    Return _CetomirFinPeriode.LibelleService
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne le libellé de la date de début d'abonnement de l'abonnement CETOMIR si une adhésion est présente à la fin de cette période sur ce cheptel pour l'UL considérée. Chaîne vide dans le cas contraire.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le libellé de la date de début d'abonnement retournée par le logiciel pour l'option CETOMIR à la fin de la période, ou chaine vide si aucune option CETOMIR </returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Date)> _
        Public ReadOnly Property LibelleDateDebutCetomir() As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                Else
                    Return _CetomirFinPeriode.DateDebutAbonnement.ToShortDateString()
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne le libellé de la date de fin d'abonnement de l'abonnement CETOMIR si une adhésion est présente à la fin de cette période sur ce cheptel pour l'UL considérée. Chaîne vide dans le cas contraire.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Le libellé de la date de fin d'abonnement retournée par le logiciel pour l'option CETOMIR à la fin de la période, ou chaine vide si aucune option CETOMIR </returns>
        ''' <remarks></remarks>
        <SortType(GallaTor.Objets.Core.SortType.Date)> _
        Public ReadOnly Property LibelleDateFinCetomir() As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                Else
                    ' An unset end date means an open-ended option and is shown as an empty
                    ' string.
                    If _CetomirFinPeriode.DateFinAbonnement <> Nothing Then
                        Return _CetomirFinPeriode.DateFinAbonnement.ToShortDateString()
                    Else
                        Return String.Empty
                    End If
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne un libellé indiquant si l'élevage possède un préleveur automatique qui sera facturé avec le CL, ou si l'élevage possède un contrat différent (et donc dans ce cas, on ne le facture pas)
        ''' </summary>
        ''' <value></value>
        ''' <returns>Un libellé indiquant "Oui" si l'élevage possède un préleveur automatique à ne pas facturer, "Non" dans le cas contraire, ou chaine vide si l'élevage n'a pas cette option CETOMIR à la fin de la période</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleFermePiloteCetomir() As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                Else
                    ' This label reads FermePilote only, and gives an empty string when no CETOMIR
                    ' option was found.
                    If Not _CetomirFinPeriode.FermePilote Then
                        Return "Non"
                    Else
                        Return "Oui"
                    End If
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne (ou définit) un booléen indiquant si l'élevage possède l'option CETOMIR à la fin de la période à facturer pour générer la facture
        ''' </summary>
        ''' <value></value>
        ''' <returns>True si l'élevage est facturé avec l'option CETOMIR à la fin de la période, False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public Property AvecCetomir() As Boolean
            Get
                Return _AvecCetomir
            End Get
            Set(ByVal value As Boolean)
                If Not Equals(_AvecCetomir, value) Then
                    Me.OnPropertyChanging(New String() {"AvecCetomir"})
                    _AvecCetomir = value
                    Me.OnPropertyChanged(New String() {"AvecCetomir"})
                End If
            End Set
        End Property

#End Region

#End Region

#Region " Calculs après recherche "
        ''' <summary>
        ''' Effectue des calculs complémentaires pour initialiser certaines propriétés de l'objet métier, après la recherche initiale de l'objet.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub Calculer()

            ' on déclare que l'on va modifier ces 3 propriétés qui sont recalculées et que dans l'interface, il sera nécessaire de les rafraichir
            Me.OnPropertyChanging(New String() {"NombreVachesMoyenne"})
            ' Each Changing notification here has a matching Changed notification at the end of
            ' the method, so views see the recomputed values only after the whole calculation is
            ' done.
            Me.OnPropertyChanging(New String() {"LibelleNombreVachesMoyenne"})
            Me.OnPropertyChanging(New String() {"NombreVachesFacturees"})
            Me.OnPropertyChanging(New String() {"LibelleNombreVachesFacturees"})
            Me.OnPropertyChanging(New String() {"TypeProtocoleCalcule", "LibelleTypeProtocoleCalcule", "TypeProtocoleFacture"})
            Me.OnPropertyChanging(New String() {"TypeConseilCalcule", "LibelleTypeConseilCalcule", "TypeConseilFacture"})
            Me.OnPropertyChanging(New String() {"NombreConseilCalcule", "LibelleNombreConseilCalcule", "NombreConseilFacture", "LibelleNombreConseilFacture"})
            Me.OnPropertyChanging(New String() {"LocationPreleveurRobotCalcule"})
            Me.OnPropertyChanging(New String() {"LocationPreleveurRobot"})
            Me.OnPropertyChanging(New String() {"Cetomir", "CodeServiceCetomir", "LibelleServiceCetomir", "LibelleDateDebutCetomir", "LibelleDateFinCetomir", "LibelleFermePiloteCetomir", "AvecCetomir"})

            ' nombre de vache présentes moyennes : calcul à partir des passages trouvés par l'extraction
            Dim nbVachPres As Integer
            Dim nbPassTrouves As Integer
            If Not _Controle1.IsEmpty Then
                nbVachPres += _Controle1.NombreVachesPresentes
                nbPassTrouves += 1
            End If
            If Not _Controle2.IsEmpty Then
                nbVachPres += _Controle2.NombreVachesPresentes
                nbPassTrouves += 1
            End If
            If Not _Controle3.IsEmpty Then
                nbVachPres += _Controle3.NombreVachesPresentes
                nbPassTrouves += 1
            End If
            ' With no dated passage the average is forced to 0 rather than dividing by zero. The
            ' billed cow count copied from it just below then starts at 0 too.
            If nbPassTrouves = 0 Then
                _NbVachesMoyenne = 0
            Else
                ' The average is truncated, not rounded, to two decimals. For example, 40, 41 and
                ' 41 cows give 122 / 3 = 40.666…, then Floor(4066.66…) / 100 = 40.66. Empty slots
                ' are left out of both the sum and the divisor, so two passages of 40 and 42 give
                ' 41.00.
                _NbVachesMoyenne = Math.Floor(CDec(nbVachPres / nbPassTrouves) * 100) / 100
            End If

            ' le nombre de vache facturées = le nombre de vaches présentes
            _NbVachesFacturees = _NbVachesMoyenne

            ' type protocole à facturer (_FreqPassage) : dépend de si on a un seul contrat ou plusieurs pendant cette période
            ' dépend du nomber de passages ('1' ou '4' ou '12')
            Dim typeCalc As TypageProtocolePeseeCL = TypageProtocolePeseeCL.NonDefini
            ' These two flags are cleared before the slot loop because Calculer runs again on
            ' every slot edit. Without the reset, a flag raised by an earlier state of the
            ' passages would stick.
            _ContratAvecZeroVP = False
            _ProtocoleNonValide = False
            If _Controle1.IsEmpty And _Controle2.IsEmpty And _Controle3.IsEmpty Then
                ' pas de contrôles, donc 
                _ContratDifferents = False
                typeCalc = TypageProtocolePeseeCL.NonDefini
            Else
                ' Récupération du protocole du passage #1
                _ContratDifferents = False
                If Not _Controle1.IsEmpty Then
                    If typeCalc <> _Controle1.TypeProtocole Then
                        ' A difference is only flagged once typeCalc already holds a value other
                        ' than 0. The first non-empty slot therefore just seeds typeCalc, and any
                        ' later slot with a different protocol sets _ContratDifferents.
                        If Not typeCalc = 0 Then
                            _ContratDifferents = True
                        End If
                        typeCalc = _Controle1.TypeProtocole
                    End If
                    If Not ProtocoleIsValid(_Controle1) Then
                        _ProtocoleNonValide = True
                    End If
                    If _Controle1.NombreVachesPresentes = 0 Then
                        _ContratAvecZeroVP = True
                    End If
                End If
                'Récupération du protocole du passage #2
                If Not _Controle2.IsEmpty Then
                    If typeCalc <> _Controle2.TypeProtocole Then
                        If Not typeCalc = 0 Then
                            _ContratDifferents = True
                        End If
                        typeCalc = _Controle2.TypeProtocole
                    End If
                    If Not ProtocoleIsValid(_Controle2) Then
                        _ProtocoleNonValide = True
                    End If
                    If _Controle2.NombreVachesPresentes = 0 Then
                        _ContratAvecZeroVP = True
                    End If
                End If
                'Récupération du protocole du passage #3
                If Not _Controle3.IsEmpty Then
                    If typeCalc <> _Controle3.TypeProtocole Then
                        If Not typeCalc = 0 Then
                            _ContratDifferents = True
                        End If
                        typeCalc = _Controle3.TypeProtocole
                    End If
                    If Not ProtocoleIsValid(_Controle3) Then
                        _ProtocoleNonValide = True
                    End If
                    If _Controle3.NombreVachesPresentes = 0 Then
                        _ContratAvecZeroVP = True
                    End If
                End If
            End If

            ' suivant les dates de passages ou l'absence de passages, on met à jour le type de protocole à facturer
            _TypeProtocoleCalcule = If(_ContratDifferents, Lordaren.Elevage.Objets.Belterex.TypageProtocolePeseeCL.NonDefini, typeCalc)
            ' A protocol that differs between passages becomes NonDefini in the calculated value,
            ' which RefreshErrors reports as error 23. A protocol outside the service card keeps
            ' its calculated value but is billed as NonDefini, so staff see what was found while
            ' nothing invalid is billed by default.
            _TypeProtocoleFacture = If(_ProtocoleNonValide, Lordaren.Elevage.Objets.Belterex.TypageProtocolePeseeCL.NonDefini, _TypeProtocoleCalcule)

            ' on détermine si c'est un cheptel avec l'abonnment passage par l'ALERS
            _AvecCetomir = (_CetomirFinPeriode IsNot Nothing)

            ' on met à jour le nombre de cotisations de base à facturer à la valeur calculée
            _NbCotBase = NombreCotisationBaseCalcule

            ' on récupère le type de conseil qui sera facturé à partir de celui adhéré par l'UL (1er passage de l'année et on adapte si on est sur une année < 2014)
            If New Annee(_DtFinPeriode) <= 2013 Then
                _TypeConseilCalcule = _UL.TypeAdhesion
                _TypeConseilFacture = _UL.TypeAdhesion
            Else
                _TypeConseilCalcule = TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(_UL.TypeAdhesion)
                _TypeConseilFacture = TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(_UL.TypeAdhesion)
            End If

            ' Le conseil est-il valide ? (dépend des années : à partir de 2011, le conseil A ou B n'existe plus)
            _ConseilNonValide = False

            ' on met à jour le nombre de conseil facturé
            ' Pour une absence de conseil (abandon ou absence volontaire), un adhésion individuelle ou un appui technique, le nombre de conseil est égal à ZERO, dans les autres cas, il est égal à 1
            _NbConseilCalcule = New Decimal(If((_TypeConseilCalcule = Lordaren.Elevage.Objets.Belterex.TypageConseilCL.NonDefini) Or (_TypeConseilCalcule = Lordaren.Elevage.Objets.Belterex.TypageConseilCL.AbsenceReconduction) Or (_TypeConseilCalcule = Lordaren.Elevage.Objets.Belterex.TypageConseilCL.AdhIndiv) Or (_TypeConseilCalcule = Lordaren.Elevage.Objets.Belterex.TypageConseilCL.Appui) Or (_TypeConseilCalcule = Lordaren.Elevage.Objets.Belterex.TypageConseilCL.RemiseDonneesBdd), 0, 1))
            ' The advice count is 0 for NonDefini, AbsenceReconduction, AdhIndiv, Appui and
            ' RemiseDonneesBdd, and 1 for any other type. Error 34 in RefreshErrors excludes these
            ' same types, so the two lists must change together.
            _NbConseilFacture = _NbConseilCalcule
            If Not ConseilIsValid(_UL, _DtFinPeriode) Then
                _ConseilNonValide = True
            End If
            ' _ConseilNonValide must be final before this line: an advice type outside the service
            ' card is billed as NonDefini while the calculated type is kept for display.
            _TypeConseilFacture = If(_ConseilNonValide, Lordaren.Elevage.Objets.Belterex.TypageConseilCL.NonDefini, _TypeConseilCalcule)
            ' This reads _NbVachesFacturees, which was set from the average earlier in this
            ' method, so it must stay after that assignment.
            CheckReductionConseil(_DtFinPeriode)

            ' Le cheptel fait-il l'objet d'une location du préleveur automatique ?
            _LocationPreleveurRobotCalcule = ((_TypeProtocoleFacture = TypageProtocolePeseeCL.AR11) Or (_TypeProtocoleFacture = TypageProtocolePeseeCL.AR12) Or (_TypeProtocoleFacture = Lordaren.Elevage.Objets.Belterex.TypageProtocolePeseeCL.BR11) Or (_TypeProtocoleFacture = Lordaren.Elevage.Objets.Belterex.TypageProtocolePeseeCL.BR12) Or (_TypeProtocoleFacture = Lordaren.Elevage.Objets.Belterex.TypageProtocolePeseeCL.AR9) Or (_TypeProtocoleFacture = TypageProtocolePeseeCL.BR9)) AndAlso (Not _ExemptLocationPreleveurRobot)
            ' Rental applies only to the listed sampler protocols, and it is tested on the billed
            ' protocol. A mixed or invalid protocol is billed as NonDefini and so gives no rental.
            ' The rental count assigned next reads _LocationPreleveurRobotCalcule, so that flag
            ' must be set first.
            _LocationPreleveurRobot = _LocationPreleveurRobotCalcule

            ' Le nombre de location du préleveur automatique
            _NbLocationPreleveurRobot = Me.NombreLocationPreleveurRobotCalcule()

            ' on termine en levant un évènement pour que la vue soit actualisée.
            Me.OnPropertyChanged(New String() {"NombreVachesMoyenne"})
            Me.OnPropertyChanged(New String() {"LibelleNombreVachesMoyenne"})
            Me.OnPropertyChanged(New String() {"NombreVachesFacturees"})
            Me.OnPropertyChanged(New String() {"LibelleNombreVachesFacturees"})
            Me.OnPropertyChanged(New String() {"TypeProtocoleCalcule", "LibelleTypeProtocoleCalcule", "TypeProtocoleFacture"})
            Me.OnPropertyChanged(New String() {"TypeConseilCalcule", "LibelleTypeConseilCalcule", "TypeConseilFacture"})
            Me.OnPropertyChanged(New String() {"NombreConseilCalcule", "LibelleNombreConseilCalcule", "NombreConseilFacture", "LibelleNombreConseilFacture"})
            Me.OnPropertyChanged(New String() {"LocationPreleveurRobotCalcule"})
            Me.OnPropertyChanged(New String() {"LocationPreleveurRobot"})
            Me.OnPropertyChanged(New String() {"Cetomir", "CodeServiceCetomir", "LibelleServiceCetomir", "LibelleDateDebutCetomir", "LibelleDateFinCetomir", "LibelleFermePiloteCetomir", "AvecCetomir"})

            ' The error checks read almost every field computed above, so the refresh must stay
            ' the last step.
            Call Me.RefreshErrors()
        End Sub

        ''' <summary>
        ''' Vérifie si le type du protocole défini pour ce passage est valide pour la date de contrôle.
        ''' </summary>
        ''' <param name="pass">Le passage à analyser</param>
        ''' <returns>True si le protocole est valide pour cette date de contrôle, False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Private Shared Function ProtocoleIsValid(ByVal pass As PassageCL) As Boolean
            ' An undefined protocol counts as valid here, so a passage with no matching contract
            ' does not also raise error 25. Callers only pass non-empty slots.
            If pass.TypeProtocole = TypageProtocolePeseeCL.NonDefini Then
                Return True
            End If
            Dim typeProto As TypageProtocolePeseeCL = pass.TypeProtocole
            Dim anneeControle As Annee = New Annee(pass.DateControle)
            ' The dictionary is built for the year of the passage itself, not of the period, so a
            ' passage is judged by the service card of its own year.
            Dim dicoProto As TypeProtocolePeseeCLDictionary = New TypeProtocolePeseeCLDictionary(anneeControle)
            ' Passages dated 2008 or earlier are accepted without any dictionary check.
            If anneeControle <= 2008 Then
                Return True ' pas de vérification concernant ces dates
            Else
                Return dicoProto.ContainsKey(typeProto)
            End If
        End Function

        ''' <summary>
        ''' Vérifie si le type du protocole défini pour ce passage est valide pour la date de contrôle.
        ''' </summary>
        ''' <param name="ul">L'unité laitière à analyser</param>
        ''' <param name="dtFinPeriode">La date de fin de période à analyser (année du test)</param>
        ''' <returns>True si le protocole est valide pour cette date de contrôle, False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Private Shared Function ConseilIsValid(ByVal ul As Lordaren.Elevage.Objets.Belterex.UniteLaitiere, ByVal dtFinPeriode As Date) As Boolean
            ' An undefined adhesion counts as valid, so it is reported by error 31 alone and not
            ' also by error 33.
            If ul.TypeAdhesion = TypageConseilCL.NonDefini Then
                Return True
            End If
            Dim anneePeriode As Annee = New Annee(dtFinPeriode)
            Dim typeCalc As TypageConseilCL
            Dim dicoConseil As TypeConseilCLDictionary = New TypeConseilCLDictionary(anneePeriode)
            If anneePeriode <= 2013 Then
                typeCalc = ul.TypeAdhesion
            Else
                typeCalc = TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(ul.TypeAdhesion)
            End If
            ' Periods ending in 2010 or earlier are accepted without checking the adhesion against
            ' the service card.
            If anneePeriode <= 2010 Then
                Return True ' pas de vérification concernant ces dates
            Else
                Return dicoConseil.ContainsKey(typeCalc)
            End If
        End Function

        ''' <summary>
        ''' Vérifie si l'élevage est éligible ou non à une réduction sur le conseil (en cours de période). On vérifie si l'année est en 2011 ou en 2012, puis on regarde si le nombre de vache à facturer est inférieur à 40.
        ''' </summary>
        ''' <param name="dtFinPeriode">La date de fin de la période traitée (pour vérifier quelle est l'année en cours)</param>
        ''' <remarks></remarks>
        ''' <history>
        ''' copié depuis la version PostgreSQL droite depuis ControleLaitier() de VANEA
        ''' </history>
        Private Sub CheckReductionConseil(ByVal dtFinPeriode As Date)
            Dim anneePeriode As New Annee(dtFinPeriode)
            ' This method is also called from the billed-cows setter, so it raises its own change
            ' notifications instead of relying on Calculer's.
            Me.OnPropertyChanging(New String() {"AvecReductionConseil"})
            ' The reduction applies only to periods ending in 2011 or 2012, with a billed cow
            ' count above 0 and below 40. For example, 39.5 cows gives True, while 40 or 0 gives
            ' False. In any other year it is always False, whatever the cow count.
            _AvecReducConseil = ((anneePeriode = 2011) Or (anneePeriode = 2012)) AndAlso ((_NbVachesFacturees <> 0) And (_NbVachesFacturees < 40))
            Me.OnPropertyChanged(New String() {"AvecReductionConseil"})
        End Sub

#Region " Gestion des passages & contrôles "
        ''' <summary>
        ''' Modifications supplémentaires à prendre en compte quand un passage est mis à jour (validation des données entrées par l'utilisateur)
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _Controle_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Controle1.Changed, _Controle2.Changed, _Controle3.Changed
            ' Any change in any of the three slots reruns the whole calculation and the error
            ' list. That resets every staff override that Calculer assigns: billed cows, billed
            ' protocol, billed advice type and count, base fee count, sampler rental flag and
            ' count, and AvecCetomir. SubventionFamFacture, SansPesee and Commentaire are not
            ' touched by Calculer, so they survive a slot edit.
            Calculer()
        End Sub

        ''' <summary>
        ''' Evènement levé lorsque qu'un passage est changé dans l'élevage (on sauvegarde le type de l'ancien élement modifié afin de le propager sur le nouvel élément)
        ''' </summary>
        ''' <param name="sender">L'instance du passage à modifier</param>
        ''' <param name="e">Les informations associées à cet évènement</param>
        ''' <remarks></remarks>
        Private Sub _Controle_PropertyChanging(ByVal sender As Object, ByVal e As PropertyChangingEventArgs) Handles _Controle1.PropertyChanging, _Controle2.PropertyChanging, _Controle3.PropertyChanging
            ' num stays 0 if the sender is none of the three slots. The relayed names would then
            ' end in 0.
            Dim num As Integer
            If sender Is _Controle1 Then
                num = 1
            End If
            If sender Is _Controle2 Then
                num = 2
            End If
            If sender Is _Controle3 Then
                num = 3
            End If
            ' Slot property names are relayed under the outer names with the slot number appended.
            ' For example, NombreVachesPresentes on _Controle2 becomes NombreVPPassage2 and
            ' LibelleNombreVPPassage2.
            Select Case e.PropertyName
                Case "DateControle"
                    Me.OnPropertyChanging(New String() {String.Format("DatePassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("LibelleDatePassage{0}", num)})
                Case "TypeProtocole"
                    Me.OnPropertyChanging(New String() {String.Format("ProtocolePassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("LibelleProtocolePassage{0}", num)})
                Case "NombreVachesPresentes"
                    Me.OnPropertyChanging(New String() {String.Format("NombreVPPassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("LibelleNombreVPPassage{0}", num)})
                ' A change of emptiness is relayed to every slot property, because each label
                ' returns an empty string while the slot is empty.
                Case "IsEmpty"
                    Me.OnPropertyChanging(New String() {String.Format("IsEmptyPassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("DatePassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("LibelleDatePassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("LibelleContratPassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("ContratPassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("NombreVPPassage{0}", num)})
                    Me.OnPropertyChanging(New String() {String.Format("LibelleNombreVPPassage{0}", num)})
            End Select
        End Sub

        ''' <summary>
        ''' Evènement levé lorsque qu'un passage est changé dans l'élevage (on sauvegarde le type de l'ancien élement modifié afin de le propager sur le nouvel élément)
        ''' </summary>
        ''' <param name="sender">L'instance du passage à modifier</param>
        ''' <param name="e">Les informations associées à cet évènement</param>
        ''' <remarks></remarks>
        Private Sub _Controle_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles _Controle1.PropertyChanged, _Controle2.PropertyChanged, _Controle3.PropertyChanged
            Dim num As Integer
            If sender Is _Controle1 Then
                num = 1
            End If
            If sender Is _Controle2 Then
                num = 2
            End If
            If sender Is _Controle3 Then
                num = 3
            End If
            Select Case e.PropertyName
                Case "DateControle"
                    Me.OnPropertyChanged(New String() {String.Format("DatePassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("LibelleDatePassage{0}", num)})
                Case "TypeProtocole"
                    Me.OnPropertyChanged(New String() {String.Format("ProtocolePassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("LibelleProtocolePassage{0}", num)})
                Case "NombreVachesPresentes"
                    Me.OnPropertyChanged(New String() {String.Format("NombreVPPassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("LibelleNombreVPPassage{0}", num)})
                ' Same fan-out as on the Changing side, so every Changing notification for a slot
                ' gets its matching Changed notification.
                Case "IsEmpty"
                    Me.OnPropertyChanged(New String() {String.Format("IsEmptyPassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("DatePassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("LibelleDatePassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("ContratPassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("LibelleContratPassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("NombreVPPassage{0}", num)})
                    Me.OnPropertyChanged(New String() {String.Format("LibelleNombreVPPassage{0}", num)})
            End Select
        End Sub

        ''' <summary>
        ''' Classe interne contenant les valeurs d'un passage (date de passage, nombre de vache présente)
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> _
        Private NotInheritable Class PassageCL
            Inherits SerializablePropertyTrackingObject
            Implements ICopyable(Of PassageCL)

#Region " Champs membres "
            Private _DtControle As Date
            Private _TypeProtocole As Lordaren.Elevage.Objets.Belterex.TypageProtocolePeseeCL
            ''' <summary>
            ''' _IsEmpty starts False, and MajEmpty only raises events when the value flips. The
            ''' Reset call in the constructor therefore always turns a fresh slot to empty and
            ''' raises the IsEmpty notifications once. A slot is never Nothing in the outer class;
            ''' an empty slot stands for "no passage".
            ''' </summary>
            Private _IsEmpty As Boolean
            Private _NbVP As Integer
            Private _DtDebPeriode As Date
            Private _DtFinPeriode As Date
            Private _NumeroCheptel As IdentifiantCheptel
#End Region

#Region " Ctor "
            ''' <summary>
            ''' Construit un nouvel objet ControleLaitier pour le premier appel.
            ''' </summary>
            ''' <param name="numeroCheptel">La clé NumeroCheptel de la table 'RefletCL'</param>
            ''' <param name="dtDebPeriode">La date de début de période (1er jour du mois facturé).</param>
            ''' <param name="dtFinPeriode">La date de fin de période (dernier jour du mois facturé).</param>
            ''' <remarks></remarks>
            Public Sub New(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDebPeriode As Date, ByVal dtFinPeriode As Date)
                ' Events raised while the constructor runs reach no outer handler, because the
                ' WithEvents field is only assigned after construction returns.
                If numeroCheptel Is Nothing Then
                    Throw New ArgumentNullException("numeroCheptel")
                End If
                If dtDebPeriode = Nothing Then
                    Throw New ArgumentNullException("dtDebPeriode")
                End If
                If dtFinPeriode = Nothing Then
                    Throw New ArgumentNullException("dtFinPeriode")
                End If
                ' Set before Reset so that a slot starts undefined even though the reset path does
                ' not load a contract for an unset date.
                _TypeProtocole = TypageProtocolePeseeCL.NonDefini
                _DtDebPeriode = dtDebPeriode
                _DtFinPeriode = dtFinPeriode
                _NumeroCheptel = numeroCheptel

                ' un reset pour sortir ici, rien d'autre à faire
                Me.Reset()
            End Sub

            ''' <summary>
            ''' Construit un nouvel objet ControleLaitier dans le cas où il a été trouvé un passage #1 pour cet élevage pendant la période traitée.
            ''' </summary>
            ''' <param name="reflet">L'objet contenant les données d'un CL fait dans l'élevage à cette date.</param>
            ''' <param name="dtDebPeriode">La date de début de période (1er jour du mois facturé).</param>
            ''' <param name="dtFinPeriode">La date de fin de période (dernier jour du mois facturé).</param>
            ''' <remarks></remarks>
            Public Sub New(ByVal reflet As RefletCL, ByVal dtDebPeriode As Date, ByVal dtFinPeriode As Date)
                Me.New(reflet.NumeroCheptel, dtDebPeriode, dtFinPeriode)

                ' The date is written to the field directly, bypassing the property. A reflet is
                ' therefore not checked against the period bounds here, while a date typed later
                ' is.
                _DtControle = reflet.DateControle

                ' on va chercher le contrat qui correspond au contrôle actuel
                Dim contr As ContratPeseeCL = ContratPeseeCL.Load(reflet.NumeroCheptel, reflet.DateControle)
                ' The protocol comes from the contract valid on the control date, not from the
                ' period's contracts. With no contract on that date the slot is NonDefini.
                _TypeProtocole = If(contr Is Nothing, TypageProtocolePeseeCL.NonDefini, contr.TypeProtocolePeseeCL)

                ' On charge depuis le RefletCL
                _NbVP = reflet.NombreVachesPresentes

                ' on recalcule si le passage est vide ou non
                MajEmpty()
            End Sub
#End Region

#Region " Méthodes de sérialisation "
            ''' <summary>
            ''' Constructeur utilisé pendant la désérialisation, classe scellée : privé
            ''' </summary>
            ''' <param name="info">Informations de sérialisation</param>
            ''' <param name="context">Contexte de sérialisation</param>
            ''' <remarks></remarks>
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            ''' <summary>
            ''' Sérialise cette instance dans les informations de sérialisation spécifiées.
            ''' </summary>
            ''' <param name="info">Paramètres de sérialisation.</param>
            ''' <param name="context">Paramètres de contexte, hérités et à ignorer</param>
            <System.Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            ''' <summary>
            ''' Sérialisation spécifique
            ''' </summary>
            ''' <param name="writer">Ecrivain de sérialisation</param>
            ''' <param name="context">Objet de contexte ou null</param>
            ''' <remarks></remarks>
            Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
                If writer Is Nothing Then
                    Throw New ArgumentNullException("writer")
                End If
                MyBase.InternalSerializeOwnedData(writer, context)
                ' The write order here must match the read order in InternalDeserializeOwnedData
                ' field by field.
                Call writer.WriteOptimized(_DtControle)
                ' The protocol is written as its Int32 value and cast back on read, so renumbering
                ' the enum would change what stored data means.
                Call writer.WriteOptimized(CInt(_TypeProtocole))
                writer.Write(_IsEmpty)
                Call writer.WriteOptimized(_NbVP)
                Call writer.WriteOptimized(_DtDebPeriode)
                Call writer.WriteOptimized(_DtFinPeriode)
                writer.WriteObject(_NumeroCheptel)
            End Sub

            ''' <summary>
            ''' Désérialisation spécifique
            ''' </summary>
            ''' <param name="reader">Lecteur de sérialisation</param>
            ''' <param name="context">Objet de contexte ou null</param>
            ''' <remarks></remarks>
            Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
                If reader Is Nothing Then
                    Throw New ArgumentNullException("reader")
                End If
                MyBase.InternalDeserializeOwnedData(reader, context)
                With reader
                    _DtControle = .ReadOptimizedDateTime()
                    _TypeProtocole = CType(.ReadOptimizedInt32(), TypageProtocolePeseeCL)
                    _IsEmpty = .ReadBoolean()
                    _NbVP = .ReadOptimizedInt32()
                    _DtDebPeriode = .ReadOptimizedDateTime()
                    _DtFinPeriode = .ReadOptimizedDateTime()
                    _NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                End With
            End Sub
#End Region

#Region " Implémentation de ICopiable(Of PassageCL) "
            ''' <summary>
            ''' Copie cette instance dans une nouvelle instance identique.
            ''' </summary>
            ''' <returns>Une copie identique de cette instance sous la forme d'une nouvelle instance contenant une copie profonde de toutes les données de cette instance.</returns>
            ''' <remarks></remarks>
            Public Overloads Function Copy() As PassageCL Implements ICopyable(Of PassageCL).Copy
                Return DirectCast(MyBase.CopyCore(), PassageCL)
            End Function
#End Region

#Region " Propriétés, événements & Méthodes "

            ''' <summary>
            ''' Evènement levé lorsqu'un élément est modifié
            ''' </summary>
            ''' <param name="sender"></param>
            ''' <param name="e"></param>
            ''' <remarks></remarks>
            Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

            ''' <summary>
            ''' Lève l'événement Changed
            ''' </summary>
            ''' <param name="e">Les arguments de l'événement</param>
            ''' <remarks></remarks>
            Private Sub OnChanged(ByVal e As System.EventArgs)
                ' Calculer in the outer class runs once per raise, and a single date edit can
                ' raise this up to three times.
                RaiseEvent Changed(Me, e)
            End Sub

            ''' <summary>
            ''' Date à laquelle ce passage à été contrôlé.
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property DateControle() As Date

                Get
                    Return _DtControle
                End Get

                Set(ByVal value As Date)
                    ' Equals on two Date values compares the values, so setting the same date
                    ' raises no change notification.
                    If Not Equals(_DtControle, value) Then
                        Me.OnPropertyChanging(New String() {"DateControle", "LibelleDateControle"})
                        _DtControle = value
                        ' Changed is raised here, before LoadContratFromDate has refreshed the
                        ' protocol for the new date. The outer Calculer therefore first runs with
                        ' the old protocol. LoadContratFromDate and MajEmpty raise Changed again
                        ' when they change something, so the later runs see the final state.
                        Me.OnChanged(EventArgs.Empty)
                        Me.OnPropertyChanged(New String() {"DateControle", "LibelleDateControle"})
                    End If
                    ' These two calls run even when the date is unchanged, so assigning the same
                    ' date still re-reads the contract valid on that date and re-derives IsEmpty.
                    LoadContratFromDate()
                    MajEmpty()
                End Set

            End Property

            ''' <summary>
            ''' La date du contrôle, sous forme de chaîne de caractères
            ''' </summary>
            ''' <value></value>
            ''' <returns>Une chaîne vide si la date n'est pas initialisée, ou 'dd/mm/yyyy' (date retournée par la propriété 'DateControle')</returns>
            ''' <remarks></remarks>
            Public ReadOnly Property LibelleDateControle() As String
                Get
                    If Not _IsEmpty Then
                        Return _DtControle.ToShortDateString()
                    End If
                    Return String.Empty
                End Get
            End Property

            ''' <summary>
            ''' Type de contrôle fait à cette date là (/!\ uniquement utilisable pour la période prise en compte)
            ''' </summary>
            ''' <value></value>
            ''' <returns>Le type de contrat CL valide à cette date DANS la période (DB : non défini)</returns>
            ''' <remarks></remarks>
            Public ReadOnly Property TypeProtocole() As Lordaren.Elevage.Objets.Belterex.TypageProtocolePeseeCL
                Get
                    Return _TypeProtocole
                End Get
            End Property

            ''' <summary>
            ''' Type de contrôle fait à cette date là, sous forme de libellé
            ''' </summary>
            ''' <value></value>
            ''' <returns>Le libellé du type de contrat CL valide à cette date DANS la période (chaîne vide si la date n'est pas initialisée)</returns>
            ''' <remarks></remarks>
            Public ReadOnly Property LibelleTypeProtocole() As String
                Get
                    If _IsEmpty Then
                        Return String.Empty
                    End If
                    Dim dico As New TypeProtocolePeseeCLDictionary()
                    If dico.ContainsKey(_TypeProtocole) Then
                        Return dico(_TypeProtocole)
                    End If
                    Return "## ERROR ##"
                End Get
            End Property

            ''' <summary>
            ''' Indique si ce slot de passage est vide ou pas.
            ''' </summary>
            ''' <value></value>
            ''' <returns>True si ce slot de passage est vide (aucune date, aucun contrat, 0 vaches en lait...)</returns>
            ''' <remarks>La propriété est redondante avec les propriétés 'DateControle','TypeContrat' et 'NombreVachesPresentes' mais donne un autre point de vue.</remarks>
            Public ReadOnly Property IsEmpty() As Boolean
                Get
                    Return _IsEmpty
                End Get
            End Property

            ''' <summary>
            ''' Nombre de vaches présentes constatés pour ce contrôle laitier.
            ''' </summary>
            ''' <value></value>
            ''' <returns>Le nombre de vaches présentes constaté lors de ce passage.</returns>
            ''' <remarks></remarks>
            Public Property NombreVachesPresentes() As Integer

                Get
                    Return _NbVP
                End Get

                Set(ByVal value As Integer)
                    ' No range check is made: negative or zero counts are stored as given, and
                    ' zero raises error 24 once Calculer runs.
                    If Not Equals(_NbVP, value) Then
                        Me.OnPropertyChanging(New String() {"NombreVachesPresentes", "LibelleNombreVachesPresentes"})
                        _NbVP = value
                        Me.OnChanged(EventArgs.Empty)
                        Me.OnPropertyChanged(New String() {"NombreVachesPresentes", "LibelleNombreVachesPresentes"})
                    End If
                End Set

            End Property

            ''' <summary>
            ''' Retourne le nombre de vache présentes sous forme de chaîne de caractères.
            ''' </summary>
            ''' <value></value>
            ''' <returns>Le nombre de vaches présentes sous forme de chaîne de caractères.</returns>
            ''' <remarks></remarks>
            Public ReadOnly Property LibelleNombreVachesPresentes() As String
                Get
                    If Not _IsEmpty Then
                        ' The cow count uses the invariant format and the date uses the current
                        ' culture's short date, so this label and LibelleComplet mix two
                        ' formatting rules.
                        Return _NbVP.ToNumberInvariantString()
                    End If
                    Return String.Empty
                End Get
            End Property

            ''' <summary>
            ''' Fournit un libellé complet du passage (typiquement pour les totaux)
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property LibelleComplet() As String
                Get
                    If Not _IsEmpty Then
                        ' Gives "<short date> (45 VP)" for a dated slot with 45 cows, and an empty
                        ' string for an empty slot.
                        Return String.Format("{0} ({1} VP)", _DtControle.ToShortDateString(), _NbVP)
                    End If
                    Return String.Empty
                End Get
            End Property

            ''' <summary>
            ''' Remet l'objet à zéro
            ''' </summary>
            ''' <remarks></remarks>
            Public Sub Reset()
                ' Clearing the date goes through the property, which also resets the protocol to
                ' NonDefini and empties the slot.
                DateControle = Nothing
                NombreVachesPresentes = 0
                ' à la fin du reset : devrait être vide
                MajEmpty()
            End Sub

            ''' <summary>
            ''' Mise à jour de la propriété 'IsEmpty'
            ''' </summary>
            ''' <remarks></remarks>
            Private Sub MajEmpty()
                ' Emptiness depends only on the date being unset. A dated passage with zero cows
                ' is not empty. It counts in the average and raises error 24 instead of being
                ' skipped.
                Dim vide As Boolean = (Equals(_DtControle, Nothing))
                If Not Equals(_IsEmpty, vide) Then
                    Me.OnPropertyChanging(New String() {"IsEmpty"})
                    _IsEmpty = vide
                    Me.OnChanged(EventArgs.Empty)
                    Me.OnPropertyChanged(New String() {"IsEmpty"})
                End If
            End Sub

            ''' <summary>
            ''' Recherche le contrat CL valide à cette date pour cet élevage
            ''' </summary>
            ''' <remarks></remarks>
            Private Sub LoadContratFromDate()
                Dim typeProtoAFacturer As Lordaren.Elevage.Objets.Belterex.TypageProtocolePeseeCL
                ' An unset date needs no contract lookup and maps straight to NonDefini.
                If Equals(_DtControle, Nothing) Then
                    typeProtoAFacturer = TypageProtocolePeseeCL.NonDefini
                Else
                    ' date de contrôle en dehors de la période ? oui : on arrête là (on ferme le contrôle non valable pour cette période
                    If (_DtControle < _DtDebPeriode) Or (_DtControle > _DtFinPeriode) Then
                        ' A date outside the period is rejected by clearing it through the
                        ' property. The nested setter call sees an unset date, takes the first
                        ' branch (NonDefini, no contract load) and empties the slot, so the
                        ' recursion stops after one level. Exit Sub keeps the out-of-range date
                        ' from loading a contract.
                        DateControle = Nothing
                        Exit Sub
                    End If
                    ' on va chercher le contrat qui correspond au contrôle actuel
                    Dim contr As ContratPeseeCL = ContratPeseeCL.Load(_NumeroCheptel, _DtControle)
                    ' The contract is looked up for each date change, so moving a passage across a
                    ' contract boundary changes its protocol.
                    typeProtoAFacturer = If(contr Is Nothing, TypageProtocolePeseeCL.NonDefini, contr.TypeProtocolePeseeCL)
                End If
                ' Changed is only raised when the protocol really changes. This avoids an extra
                ' Calculer run on every same-protocol date edit.
                If Not Equals(_TypeProtocole, typeProtoAFacturer) Then
                    Me.OnPropertyChanging(New String() {"TypeProtocole", "LibelleTypeProtocole"})
                    _TypeProtocole = typeProtoAFacturer
                    Me.OnChanged(EventArgs.Empty)
                    Me.OnPropertyChanged(New String() {"TypeProtocole", "LibelleTypeProtocole"})
                End If
            End Sub

#End Region

        End Class

#End Region

#End Region

    End Class

End Namespace
