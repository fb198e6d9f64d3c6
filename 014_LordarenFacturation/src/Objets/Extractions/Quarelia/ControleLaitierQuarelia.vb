' Builds the dairy-recording billing line for one herd over one period. The constructor gathers
' the dairy unit, the contracts, up to three recorded visits and several herd complement flags.
' Calculer then derives the cow averages, protocol, advisory and robot-rental quantities, and
' RefreshErrors lists the anomalies. Each visit lives in a nested PassageCL whose edits raise
' Changed, which the owner handles by re-running Calculer, so every visit edit recomputes the
' billed values. Billed values start equal to the computed ones and can then be edited through the
' string properties. State goes through the fast serializer, whose write and read sequences must
' stay in step.
Imports System.Runtime.Serialization
Imports System.Security

Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.GestionCheptel
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process.Extractions
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized

Imports GallaTor
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Extensions

Namespace Objets.Extractions.Quarelia

  ''' <summary>
  ''' Billing entity for one herd and one period; through IProcessErrors it exposes the anomalies
  ''' found by RefreshErrors with a count and an icon. Once the constructor has run, the three visit
  ''' slots are never Nothing.
  ''' </summary>
  <Serializable> Public NotInheritable Class ControleLaitierQuarelia
    Inherits DataEntity
    Implements ICopyable(Of ControleLaitierQuarelia)
    Implements IProcessErrors

#Region " ----------==========       VARIABLES       ==========---------- "

#Region " Variables organisation / cheptel "
    ''' <summary>
    ''' Herd identity taken from _Cheptel; used for the authorization count and to build blank
    ''' visits.
    ''' </summary>
    Private _NumeroCheptel As IdentifiantCheptel
    Private _Cheptel As Cheptel
    Private _UL As UniteLaitiere
    ''' <summary>
    ''' Copy of the contracts passed in; it drives the sector, the contract checks in RefreshErrors
    ''' and NombreContratsPeriode.
    ''' </summary>
    Private _Contrats As List(Of ContratPeseeCL)
    Private _Periode As String
    Private _DtDebPeriode As Date
    Private _DtFinPeriode As Date
    ''' <summary>
    ''' Every visit loaded for the period, sorted by control date; only the first three feed the
    ''' visit slots, and any beyond that only raise error 22.
    ''' </summary>
    Private _Passages As RefletCLCollection
    ''' <summary>
    ''' Cleared and refilled by each RefreshErrors call.
    ''' </summary>
    Private _Errors As ProcessErrorCollection = New ProcessErrorCollection
    ''' <summary>
    ''' Assigned only in the constructor and not written by the serializer, so it can be Nothing
    ''' after deserialization; RefreshErrors loads the same category again in that case.
    ''' </summary>
    Private ReadOnly _CatPrest As CategoriePrestation
    ''' <summary>
    ''' The three visit slots in date order; WithEvents so that a Changed event on any of them
    ''' re-runs Calculer. Blank visits fill unused slots, so the properties below dereference them
    ''' without checks.
    ''' </summary>
    Private WithEvents _Controle1 As PassageCL
    Private WithEvents _Controle2 As PassageCL
    Private WithEvents _Controle3 As PassageCL
    ''' <summary>
    ''' 'F' when AdhesionPrelAuto.GetCount finds nothing for the herd at period end, 'P' otherwise;
    ''' _LibelleTypeFacture holds the matching label.
    ''' </summary>
    Private _TypeFacture As String
    Private _LibelleTypeFacture As String
    ''' <summary>
    ''' Sector of the contract with the latest start date, or an empty string when there is no
    ''' contract.
    ''' </summary>
    Private _Secteur As String
    ''' <summary>
    ''' These four flags are read once at construction from loaded complement types. They feed
    ''' NombreCotisationBaseCalcule and NombreLocationPreleveurRobotCalcule.
    ''' </summary>
    Private _BallmannExemptCotisationBase As Boolean
    Private _BallmannDemiCotisationBase As Boolean
    Private _ExemptLocationPreleveurRobot As Boolean
    Private _DemiLocationPreleveurRobot As Boolean
#End Region

#Region " Variables de calcul "
    ''' <summary>
    ''' Computed and billed values come in pairs (a …Calcule field with a …Facture or plain one).
    ''' Calculer sets both from the visits; the billed one may then be edited through a property and
    ''' is overwritten by the next Calculer run.
    ''' </summary>
    Private _LocationPreleveurRobotCalcule As Boolean
    Private _LocationPreleveurRobot As Boolean
    ''' <summary>
    ''' Set by Calculer and reported by RefreshErrors: _ContratDifferents as error 23,
    ''' _ContratAvecZeroVP as 24, _ProtocoleNonValide as 25 and _ConseilNonValide as 33.
    ''' </summary>
    Private _ContratDifferents As Boolean
    Private _ContratAvecZeroVP As Boolean
    Private _ProtocoleNonValide As Boolean
    Private _ConseilNonValide As Boolean
    Private _NbCotBase As Decimal
    ''' <summary>
    ''' Average of cows present over the non-empty visits, floored to two decimals;
    ''' _NbVachesFacturees starts from it.
    ''' </summary>
    Private _NbVachesMoyenne As Decimal
    Private _NbVachesFacturees As Decimal
    Private _SansPesee As Boolean
    Private _TypeProtocoleCalcule As TypageProtocolePeseeCL
    Private _TypeProtocoleFacture As TypageProtocolePeseeCL
    Private _NbConseilCalcule As Decimal
    Private _NbConseilFacture As Decimal
    Private _TypeConseilCalcule As TypageConseilCL
    Private _TypeConseilFacture As TypageConseilCL
    ''' <summary>
    ''' True only for a period ending in 2011 or 2012 with a non-zero billed cow count below 40; see
    ''' CheckReductionConseil.
    ''' </summary>
    Private _AvecReducConseil As Boolean
    Private _NbLocationPreleveurRobot As Decimal
#End Region

    ''' <summary>
    ''' Free text with no effect on the calculation; serialized last, through its property.
    ''' </summary>
    Private _Commentaire As String

#End Region

#Region " ----------==========       CONSTRUCTEUR(S)       ==========---------- "

    ''' <summary>
    ''' A Date equal to Nothing (DateTime.MinValue) counts as a missing argument. The steps below
    ''' must keep their order. The category is needed by the authorization count, and the unit,
    ''' contracts and visit slots must all be set before Calculer, which itself ends with
    ''' RefreshErrors.
    ''' </summary>
    Public Sub New(ul As UniteLaitiere, chept As Cheptel, contrats As IEnumerable(Of ContratPeseeCL), periode As String, dtDebPeriode As Date, dtFinPeriode As Date)
      If ul Is Nothing Then Throw New ArgumentNullException("ul")
      If chept Is Nothing Then Throw New ArgumentNullException("chept")
      If contrats Is Nothing Then Throw New ArgumentNullException("contrats")
      If periode Is Nothing Then Throw New ArgumentNullException("periode")
      If dtDebPeriode = Nothing Then Throw New ArgumentNullException("dtDebPeriode")
      If dtFinPeriode = Nothing Then Throw New ArgumentNullException("dtFinPeriode")

      _UL = ul
      _Cheptel = chept
      ' The prestation category is required by the authorization counts; if it cannot be loaded,
      ' construction stops with InvalidOperationException.
      _CatPrest = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CLAIT")
      If _CatPrest Is Nothing Then
        Throw New InvalidOperationException("La catégorie de prestation '{0}' n'a pas pû être chargée correctement".ToFormatInvariant("CLAIT"))
      End If
      _NumeroCheptel = _Cheptel.NumeroCheptel
      ' A new List copies the sequence, so later changes to the caller's collection do not reach
      ' this entity; the contract objects themselves are shared.
      _Contrats = New List(Of ContratPeseeCL)(contrats)
      If _Contrats IsNot Nothing AndAlso _Contrats.Count > 0 Then
        ' Sorting by start date and taking the last element picks the contract that started
        ' latest. For example, of contracts started in January and in June, the June one gives the
        ' sector.
        _Secteur = _Contrats.OrderBy(Function(c As ContratPeseeCL) c.DateDebutContrat).ElementAtOrDefault(_Contrats.Count - 1).Secteur
      Else
        _Secteur = String.Empty
      End If
      _Periode = periode
      _DtDebPeriode = dtDebPeriode
      _DtFinPeriode = dtFinPeriode

      ' Counts authorizations for the full herd identity at period end; RefreshErrors repeats this
      ' count and compares it with one made for a differently built identity (error 12).
      Dim nbAutorisation As Integer = AdhesionPrelAuto.GetCount(_NumeroCheptel, _CatPrest, _DtFinPeriode, True)
      If nbAutorisation = 0 Then
        _TypeFacture = "F"
        _LibelleTypeFacture = "Facture"
      Else
        _TypeFacture = "P"
        _LibelleTypeFacture = "Prélèvement"
      End If

      ' Each complement is evaluated at Date.Now, so these flags reflect the herd's settings today
      ' rather than during the period. When both the exemption and the half-rate flag are active,
      ' the exemption wins in NombreCotisationBaseCalcule.
      Dim ballmann As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_BAXCO", Elevage.QuareliaGlobals.ServiceElevageQuarelia)
      _BallmannExemptCotisationBase = ballmann.IsComplementActif(_Cheptel, Date.Now)
      ballmann = TypeComplementCheptel.Load("FACL_BADCO", Elevage.QuareliaGlobals.ServiceElevageQuarelia)
      _BallmannDemiCotisationBase = ballmann.IsComplementActif(_Cheptel, Date.Now)

      Dim noLocRobot As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_PRXLO", Elevage.QuareliaGlobals.ServiceElevageQuarelia)
      _ExemptLocationPreleveurRobot = noLocRobot.IsComplementActif(_Cheptel, Date.Now)
      noLocRobot = TypeComplementCheptel.Load("FACL_DPRLO", Elevage.QuareliaGlobals.ServiceElevageQuarelia)
      _DemiLocationPreleveurRobot = noLocRobot.IsComplementActif(_Cheptel, Date.Now)

      ' Visits are re-sorted by control date so that slot 1 holds the earliest. For example,
      ' visits in March, January and February fill slots 1, 2 and 3 as January, February, March; a
      ' fourth visit stays only in _Passages.
      _Passages = RefletCLCollection.Load(_Cheptel, dtDebPeriode, dtFinPeriode, True)
      If _Passages IsNot Nothing AndAlso _Passages.Count > 0 Then
        _Passages = RefletCLCollection.NewInstance(_Passages.OrderBy(Function(reflet As RefletCL) reflet.DateControle))
        If _Passages.Count >= 1 Then
          _Controle1 = New PassageCL(_Passages(0), _DtDebPeriode, _DtFinPeriode)
        End If
        If _Passages.Count >= 2 Then
          _Controle2 = New PassageCL(_Passages(1), _DtDebPeriode, _DtFinPeriode)
        End If
        If _Passages.Count >= 3 Then
          _Controle3 = New PassageCL(_Passages(2), _DtDebPeriode, _DtFinPeriode)
        End If
      End If
      ' Blank visits are fully constructed before the WithEvents field is assigned, so the events
      ' Reset raises during their construction reach no handler here.
      If _Controle1 Is Nothing Then _Controle1 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)
      If _Controle2 Is Nothing Then _Controle2 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)
      If _Controle3 Is Nothing Then _Controle3 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)

      ' Fills every computed and billed value and the error list; it must come last because it
      ' reads every field set above.
      Calculer()
    End Sub

    Private Sub New(info As SerializationInfo, context As StreamingContext)
      MyBase.New(info, context)
    End Sub

#End Region

#Region " ----------==========       IMPLÉMENTATIONS PUBLIQUES       ==========---------- "

    <SecurityCritical>
    Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Writes the fields in a fixed order that InternalDeserializeOwnedData reads back one for one.
    ''' Adding, removing or moving a field on one side only shifts every later value. _CatPrest is
    ''' not written.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(writer As FastSerializer.SerializationWriter, context As Object)
      If writer Is Nothing Then Throw New ArgumentNullException("writer")

      MyBase.InternalSerializeOwnedData(writer, context)

      'Cheptel / Contrat
      writer.WriteObject(_NumeroCheptel)
      writer.WriteObject(_Cheptel)
      writer.WriteObject(_UL)
      writer.WriteObject(_Contrats)
      ' Strings, dates and decimals go through WriteOptimized and must be read with the matching
      ' ReadOptimized method; booleans written with Write pair with ReadBoolean.
      writer.WriteOptimized(_Periode)
      writer.WriteOptimized(_DtDebPeriode)
      writer.WriteOptimized(_DtFinPeriode)
      writer.WriteObject(_Passages)
      writer.WriteObject(_Errors)
      writer.WriteObject(_Controle1)
      writer.WriteObject(_Controle2)
      writer.WriteObject(_Controle3)
      writer.WriteOptimized(_TypeFacture)
      writer.WriteOptimized(_LibelleTypeFacture)
      writer.WriteOptimized(_Secteur)
      writer.Write(_BallmannExemptCotisationBase)
      writer.Write(_BallmannDemiCotisationBase)
      writer.Write(_ExemptLocationPreleveurRobot)
      writer.Write(_DemiLocationPreleveurRobot)
      'Données de calcul
      writer.Write(_LocationPreleveurRobotCalcule)
      writer.Write(_LocationPreleveurRobot)
      writer.Write(_ContratDifferents)
      writer.Write(_ContratAvecZeroVP)
      writer.Write(_ProtocoleNonValide)
      writer.Write(_ConseilNonValide)
      writer.WriteOptimized(_NbCotBase)
      writer.WriteOptimized(_NbVachesMoyenne)
      writer.WriteOptimized(_NbVachesFacturees)
      writer.Write(_SansPesee)
      writer.WriteObject(_TypeProtocoleCalcule)
      writer.WriteObject(_TypeProtocoleFacture)
      writer.WriteOptimized(_NbConseilCalcule)
      writer.WriteOptimized(_NbConseilFacture)
      writer.WriteObject(_TypeConseilCalcule)
      writer.WriteObject(_TypeConseilFacture)
      writer.Write(_AvecReducConseil)
      writer.WriteOptimized(_NbLocationPreleveurRobot)
      writer.WriteOptimized(Commentaire)
    End Sub

    ''' <summary>
    ''' Reads the fields in exactly the write order. Assigning the restored visits to their
    ''' WithEvents fields hooks their events again. No Calculer runs here, so the computed and
    ''' billed values are the ones that were saved, manual edits included.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(reader As FastSerializer.SerializationReader, context As Object)
      If reader Is Nothing Then Throw New ArgumentNullException("reader")

      MyBase.InternalDeserializeOwnedData(reader, context)

      'Cheptel / Contrat
      With reader
        _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
        _Cheptel = CType(.ReadObject(), Cheptel)
        _UL = CType(.ReadObject(), UniteLaitiere)
        _Contrats = CType(.ReadObject(), List(Of ContratPeseeCL))
        _Periode = .ReadOptimizedString()
        _DtDebPeriode = .ReadOptimizedDateTime()
        _DtFinPeriode = .ReadOptimizedDateTime()
        _Passages = CType(.ReadObject(), RefletCLCollection)
        _Errors = CType(.ReadObject(), ProcessErrorCollection)
        _Controle1 = CType(.ReadObject(), PassageCL)
        _Controle2 = CType(.ReadObject(), PassageCL)
        _Controle3 = CType(.ReadObject(), PassageCL)
        _TypeFacture = .ReadOptimizedString()
        _LibelleTypeFacture = .ReadOptimizedString()
        _Secteur = .ReadOptimizedString()
        _BallmannExemptCotisationBase = .ReadBoolean
        _BallmannDemiCotisationBase = .ReadBoolean
        _ExemptLocationPreleveurRobot = .ReadBoolean
        _DemiLocationPreleveurRobot = .ReadBoolean
        'Données de calcul
        _LocationPreleveurRobotCalcule = .ReadBoolean
        _LocationPreleveurRobot = .ReadBoolean
        _ContratDifferents = .ReadBoolean()
        _ContratAvecZeroVP = .ReadBoolean()
        _ProtocoleNonValide = .ReadBoolean()
        _ConseilNonValide = .ReadBoolean()
        _NbCotBase = .ReadOptimizedDecimal()
        _NbVachesMoyenne = .ReadOptimizedDecimal()
        _NbVachesFacturees = .ReadOptimizedDecimal()
        _SansPesee = .ReadBoolean()
        _TypeProtocoleCalcule = CType(.ReadObject(), TypageProtocolePeseeCL)
        _TypeProtocoleFacture = CType(.ReadObject(), TypageProtocolePeseeCL)
        _NbConseilCalcule = .ReadOptimizedDecimal()
        _NbConseilFacture = .ReadOptimizedDecimal()
        _TypeConseilCalcule = CType(.ReadObject(), TypageConseilCL)
        _TypeConseilFacture = CType(.ReadObject(), TypageConseilCL)
        _AvecReducConseil = .ReadBoolean
        _NbLocationPreleveurRobot = .ReadOptimizedDecimal()
        ' Restored through the property, matching the write side.
        Commentaire = .ReadOptimizedString()
      End With

    End Sub

    Public Function Copy() As ControleLaitierQuarelia Implements ICopyable(Of ControleLaitierQuarelia).Copy
      Return CType(CopyCore(), ControleLaitierQuarelia)
    End Function

    Public ReadOnly Property Errors As ProcessErrorCollection Implements IProcessErrors.Errors
      Get
        Return _Errors
      End Get
    End Property

    Public ReadOnly Property HasErrors As Boolean Implements IProcessErrors.HasErrors
      Get
        Return _Errors.Count > 0
      End Get
    End Property

    Public ReadOnly Property ErrorIcon As Drawing.Icon Implements IProcessErrors.ErrorIcon
      Get
        ' A blank icon when there are no errors, a red danger icon otherwise.
        If Not HasErrors Then Return My.Resources.ProjectRessources.IconeVide
        Return My.Resources.ProjectRessources.DangerRouge
      End Get
    End Property

    Public ReadOnly Property NombreErreurs As Integer Implements IProcessErrors.NombreErreurs
      Get
        Return _Errors.Count
      End Get
    End Property

    ''' <summary>
    ''' Rebuilds the error list from the current fields; Calculer calls it at its end, so the flags
    ''' it reports come from the latest calculation. Codes are grouped by subject: 0x for contracts,
    ''' 1x for holder and authorization, 2x for visits, 3x for advisory. Shadows hides a base member
    ''' of the same name, so a call through a base-typed reference does not reach this method.
    ''' </summary>
    Public Shadows Sub RefreshErrors() Implements IProcessErrors.RefreshErrors
      Dim CR As String = Environment.NewLine

      Me.OnPropertyChanging("Errors")
      Me.OnPropertyChanging("HasErrors")
      Me.OnPropertyChanging("ErrorIcon")
      Me.OnPropertyChanging("NombreErreurs")

      _Errors.Clear()

      ' A contract counts as open when it has no end date or ends after the period; two such
      ' contracts at once give error 02.
      Dim nbContratsOuverts As Integer = _Contrats.Where(Function(c As ContratPeseeCL) c.DateFinContrat = Nothing OrElse c.DateFinContrat > _DtFinPeriode).Count()
      If _Contrats.Count = 0 Then
        _Errors.Add(01, "Aucun contrat CL n'est actif sur la période.")
      End If
      If nbContratsOuverts > 1 Then
        _Errors.Add(02, "Plusieurs contrats CL sont ouverts au même moment sur la période.")
      End If
      ' A single contract is checked against the period bounds (errors 03 and 04). With zero or
      ' several contracts, the else branch compares them instead; with zero, its loops do not run,
      ' so only error 01 is raised.
      If _Contrats.Count = 1 Then
        Dim unique As ContratPeseeCL = _Contrats(0)
        If unique.DateDebutContrat > _DtDebPeriode Then
          _Errors.Add(03, "Le contrat CL a été ouvert en cours de période. Date d'ouverture : {0}.", unique.DateDebutContrat.ToShortDateString())
        End If
        If unique.ContratClos AndAlso unique.DateFinContrat < _DtFinPeriode Then
          _Errors.Add(04, "Le contrat CL se termine en cours de période. Date de clôture : {0}.", unique.DateFinContrat.ToShortDateString())
        End If
      Else
        ' Each contract is reduced to a protocol-sector key. For example, two contracts with the
        ' same protocol in different sectors give two keys, and so error 05.
        Dim recap As New HashSet(Of String)()
        For Each contrat As ContratPeseeCL In _Contrats
          Dim prot As String = "{0}-{1}".ToFormatInvariant(contrat.TypeProtocolePeseeCL, contrat.Secteur)
          If recap.Contains(prot) = False Then
            recap.Add(prot)
          End If
        Next
        If recap.Count > 1 Then
          ' The detail puts each contract on its own line; an open contract shows a placeholder
          ' instead of an end date.
          Dim detailContrats As New System.Text.StringBuilder()
          For Each contrat As ContratPeseeCL In _Contrats
            If contrat.ContratClos Then
              detailContrats.Append(CR & "Protocole {0}: {1} -> {2} / Agent : {3}".ToFormatInvariant(contrat.LibelleTypeProtocolePeseeCL, contrat.DateDebutContrat.ToShortDateString(), contrat.DateFinContrat.ToShortDateString(), contrat.Secteur))
            Else
              detailContrats.Append(CR & "Protocole {0}: {1} -> {2} / Agent : {3}".ToFormatInvariant(contrat.LibelleTypeProtocolePeseeCL, contrat.DateDebutContrat.ToShortDateString(), "../../....", contrat.Secteur))
            End If
          Next
          _Errors.Add(05, "Il y a des contrats CL différents (protocole et/ou secteur) en cours de période. {0}", detailContrats.ToString())
        End If
      End If

      ' Each contract whose protocol could not be typed gets its own error 06 listing its raw
      ' fields. CInt of a VB Boolean True is -1, so Math.Abs prints 1 when a robot is present and
      ' 0 otherwise.
      For Each c As ContratPeseeCL In _Contrats
        If c.TypeProtocolePeseeCL = TypageProtocolePeseeCL.NonDefini Then
          _Errors.Add(06, "Le type de protocole du contrat CL débutant le {0} n'est pas reconnu." & CR & "Détail : RespMesure='{1}'   NbTraiteObsv='{2}'   FreqPassage='{3}'   PresRobot='{4}' ", c.DateDebutContrat.ToShortDateString(), c.ResponsableMesure, c.CodeNombreTraiteObserve, c.FrequencePassage, Math.Abs(CInt(c.PresenceRobot)))
        End If
      Next

      ' The holder's activity starting after the period start means the herd changed holder within
      ' the period (error 11).
      If _Cheptel.DateDebutActivite > _DtDebPeriode Then _
        _Errors.Add(11, "Le cheptel a changé de détenteur au cours de la période. Le détenteur actuel est actif depuis le {0}.", _Cheptel.DateDebutActivite.ToShortDateString())

      ' Falls back to loading the same category when _CatPrest is Nothing, as it can be after
      ' deserialization.
      Dim catPrest As CategoriePrestation = If(_CatPrest, CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CLAIT"))
      ' autoAvant counts authorizations for an identity rebuilt from the herd number and tiers
      ' type alone; autoApres uses the full herd identity, the same count the constructor used to
      ' choose F or P.
      Dim autoAvant As Integer = AdhesionPrelAuto.GetCount(New IdentifiantTiers(_Cheptel.NumeroCheptel.Numero, _Cheptel.NumeroCheptel.TypeTiers), catPrest, _DtFinPeriode, True)
      Dim autoApres As Integer = AdhesionPrelAuto.GetCount(_Cheptel.NumeroCheptel, catPrest, _DtFinPeriode, True)

      ' A non-zero autoAvant with a zero autoApres means an authorization exists but not for the
      ' current holder; the constructor's count was then zero, so the line is in 'F' mode, as the
      ' message states.
      If autoAvant <> 0 And autoApres = 0 Then _
        _Errors.Add(12, "Le cheptel '{0}' a une autorisation de prélèvement active pour le contrôle laitier, mais elle ne correspond pas au détenteur 'FR {1}' actif sur ce cheptel en fin de période. Par précaution, la prestation à facturer est initialisée en mode 'Facture'. Il faut corriger l'autorisation de prélèvement enregistrée et relancer la recherche pour repasser en mode 'Prélèvement'.", _Cheptel.FormattedNumeroTiers, _Cheptel.NumeroCheptel.NumeroDetenteur)
      ' A slot is empty when its date is Nothing; all three empty gives error 21.
      If _Controle1.IsEmpty And _Controle2.IsEmpty And _Controle3.IsEmpty Then _
        _Errors.Add(21, "Aucun contrôle n'a été trouvé pour la période prise en compte.")
      ' Visits beyond the third sit in no slot and do not enter the averages; error 22 only
      ' reports them.
      If _Passages.Count > 3 Then _
        _Errors.Add(22, "Plus de 3 contrôles ont été trouvés pour la période prise en compte.")
      If _ContratDifferents Then _
        _Errors.Add(23, "Le type de protocole est différent entre les contrôles pris en compte.")
      If _ContratAvecZeroVP Then _
        _Errors.Add(24, "Il y a au moins un contrôle sans vaches présentes dans la période.")
      If _ProtocoleNonValide Then _
        _Errors.Add(25, "Il y a au moins un contrôle dont le type de protocole n'est pas conforme avec la carte de service en vigueur au moment du passage.")
      ' Error 31 uses the unit's adhesion label to show which advisory type was not recognized.
      If _TypeConseilCalcule = TypageConseilCL.NonDefini Then _
        _Errors.Add(31, "Le type de conseil <{0}> n'est pas reconnu.", _UL.LibelleTypeAdhesion)
      ' Compares the unit's visit count with its advisory's visit count. The test is skipped when
      ' the advisory type is undefined (already error 31) or when the unit's observed-milking code
      ' is 'T'.
      If Not _UL.NombrePassage = _UL.ConseilNombrePassages And Not _TypeConseilCalcule = TypageConseilCL.NonDefini AndAlso Not _UL.CodeNombreTraiteObserve = "T" Then _
        _Errors.Add(32, "Le nombre de passages ({0}) prévu dans le conseil <{1}> est différent du nombre de passages ({2}) prévu dans le protocole de pesée <{3}> (Les protocoles alternés (T) sont ignorés dans ce test).", _UL.ConseilNombrePassages.ToNumberString(), _UL.LibelleTypeAdhesion, _UL.NombrePassage.ToNumberString(), Me.LibelleTypeProtocoleCalcule)
      If _ConseilNonValide Then _
        _Errors.Add(33, "Le type de conseil enregistré au niveau de l'UL ({0}) n'est pas conforme avec la carte de service en vigueur cette année.", _UL.LibelleTypeAdhesion)

      ' Changed notifications follow the refill, pairing with the Changing ones raised before the
      ' list was cleared.
      Me.OnPropertyChanged("Errors")
      Me.OnPropertyChanged("HasErrors")
      Me.OnPropertyChanged("ErrorIcon")
      Me.OnPropertyChanged("NombreErreurs")
    End Sub

#End Region

#Region " ----------==========       PROPRIÉTÉS       ==========---------- "

#Region " Remplacement du ReloadDataRow "
    ''' <summary>
    ''' The entity is built from a herd, contracts and visits rather than a DataRow, so both
    ''' reloading and filling from a row are refused.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow As DataRow
      Get
        ThrowNoReloadSupportException()
        Return Nothing
      End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
      Throw New NotSupportedException("L'objet 'ControleLaitierQuarelia' ne prend pas en charge la fonction 'FillEntityFromDataRow(dRow As DataRow)'.")
    End Sub
#End Region

    ''' <summary>
    ''' The business identity is the herd number as text.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
      Get
        Return Me.NumeroCheptel.ToString()
      End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier As String
      Get
        Return "Cheptel à facturer en Contrôle Laitier"
      End Get
    End Property

    ''' <summary>
    ''' Returns the herd through its Tiers type.
    ''' </summary>
    Public ReadOnly Property Tiers As Tiers
      Get
        Return _Cheptel
      End Get
    End Property

    Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
      Get
        ' The null-conditional operator gives Nothing when there is no herd.
        Return _Cheptel?.NumeroCheptel
      End Get
    End Property

    Public ReadOnly Property NomEleveur As String
      Get
        If _Cheptel IsNot Nothing Then Return _Cheptel.Destinataire1
        Return String.Empty
      End Get
    End Property

    Public ReadOnly Property Commune As String
      Get
        If _Cheptel IsNot Nothing Then Return _Cheptel.Commune
        Return String.Empty
      End Get
    End Property

    Public ReadOnly Property NombreContratsPeriode As Integer
      Get
        If _Contrats IsNot Nothing Then Return _Contrats.Count
        Return 0
      End Get
    End Property

    Public ReadOnly Property Periode As String
      Get
        Return _Periode
      End Get
    End Property

    Public ReadOnly Property DateDebutPeriode As Date
      Get
        Return _DtDebPeriode
      End Get
    End Property

    Public ReadOnly Property DateFinPeriode As Date
      Get
        Return _DtFinPeriode
      End Get
    End Property

    Public ReadOnly Property Passages As RefletCLCollection
      Get
        Return _Passages
      End Get
    End Property

    Public ReadOnly Property NombrePassages As Integer
      Get
        If _Passages IsNot Nothing Then Return _Passages.Count
        Return 0
      End Get
    End Property

    Public ReadOnly Property DatePassage1 As Date
      Get
        Return _Controle1.DateControle
      End Get
    End Property

    ''' <summary>
    ''' Blank or Nothing clears the visit. Text that Date.TryParse rejects under the current culture
    ''' also clears it, because the failed parse yields Nothing. Setting the date makes the visit
    ''' reload its contract protocol, clear itself when the date falls outside the period, and raise
    ''' Changed, which re-runs Calculer.
    ''' </summary>
    <SortTypeAttribute(SortType.Date)> _
    Public Property LibelleDatePassage1 As String
      Get
        Return _Controle1.LibelleDateControle
      End Get
      Set(value As String)
        If value Is Nothing OrElse String.IsNullOrEmpty(value.Trim()) Then
          _Controle1.DateControle = Nothing
        Else
          Dim lDate As Date
          _Controle1.DateControle = If(Date.TryParse(value.Trim(), lDate), lDate, Nothing)
        End If
      End Set
    End Property

    Public ReadOnly Property ProtocolePassage1 As TypageProtocolePeseeCL
      Get
        Return _Controle1.TypeProtocole
      End Get
    End Property

    Public ReadOnly Property LibelleProtocolePassage1 As String
      Get
        Return _Controle1.LibelleTypeProtocole
      End Get
    End Property

    Public ReadOnly Property NombreVPPassage1 As Integer
      Get
        Return _Controle1.NombreVachesPresentes
      End Get
    End Property

    ''' <summary>
    ''' Blank text sets 0 cows; text that is not an integer is ignored and leaves the count
    ''' unchanged. A real change raises Changed and re-runs Calculer. The count alone never changes
    ''' whether the visit is empty; only the date does.
    ''' </summary>
    <SortTypeAttribute(SortType.Int32)>
    Public Property LibelleNombreVPPassage1 As String
      Get
        Return _Controle1.LibelleNombreVachesPresentes
      End Get
      Set(value As String)
        If value Is Nothing OrElse String.IsNullOrEmpty(value.Trim()) Then
          _Controle1.NombreVachesPresentes = Nothing
        Else
          Dim nbVP As Integer
          If Integer.TryParse(value.Trim(), nbVP) Then
            _Controle1.NombreVachesPresentes = nbVP
          End If
        End If
      End Set
    End Property

    Public ReadOnly Property IsEmptyPassage1 As Boolean
      Get
        Return _Controle1.IsEmpty
      End Get
    End Property

    Public ReadOnly Property DatePassage2 As Date
      Get
        Return _Controle2.DateControle
      End Get
    End Property

    ''' <summary>
    ''' Same parsing rules as LibelleDatePassage1, applied to the second slot.
    ''' </summary>
    <SortTypeAttribute(SortType.Date)> _
    Public Property LibelleDatePassage2 As String
      Get
        Return _Controle2.LibelleDateControle
      End Get
      Set(value As String)
        If value Is Nothing OrElse String.IsNullOrEmpty(value.Trim()) Then
          _Controle2.DateControle = Nothing
        Else
          Dim lDate As Date
          _Controle2.DateControle = If(Date.TryParse(value.Trim(), lDate), lDate, Nothing)
        End If
      End Set
    End Property

    Public ReadOnly Property ProtocolePassage2 As TypageProtocolePeseeCL
      Get
        Return _Controle2.TypeProtocole
      End Get
    End Property

    Public ReadOnly Property LibelleProtocolePassage2 As String
      Get
        Return _Controle2.LibelleTypeProtocole
      End Get
    End Property

    Public ReadOnly Property NombreVPPassage2 As Integer
      Get
        Return _Controle2.NombreVachesPresentes
      End Get
    End Property

    ''' <summary>
    ''' Same parsing rules as LibelleNombreVPPassage1, applied to the second slot.
    ''' </summary>
    <SortTypeAttribute(SortType.Int32)> _
    Public Property LibelleNombreVPPassage2 As String
      Get
        Return _Controle2.LibelleNombreVachesPresentes
      End Get
      Set(value As String)
        If value Is Nothing OrElse String.IsNullOrEmpty(value.Trim()) Then
          _Controle2.NombreVachesPresentes = Nothing
        Else
          Dim nbVP As Integer
          If Integer.TryParse(value.Trim(), nbVP) Then
            _Controle2.NombreVachesPresentes = nbVP
          End If
        End If
      End Set
    End Property

    Public ReadOnly Property IsEmptyPassage2 As Boolean
      Get
        Return _Controle2.IsEmpty
      End Get
    End Property

    Public ReadOnly Property DatePassage3 As Date
      Get
        Return _Controle3.DateControle
      End Get
    End Property

    ''' <summary>
    ''' Same parsing rules as LibelleDatePassage1, applied to the third slot.
    ''' </summary>
    <SortTypeAttribute(SortType.Date)> _
    Public Property LibelleDatePassage3 As String
      Get
        Return _Controle3.LibelleDateControle
      End Get
      Set(value As String)
        If value Is Nothing OrElse String.IsNullOrEmpty(value.Trim()) Then
          _Controle3.DateControle = Nothing
        Else
          Dim lDate As Date
          _Controle3.DateControle = If(Date.TryParse(value.Trim(), lDate), lDate, Nothing)
        End If
      End Set
    End Property

    Public ReadOnly Property ProtocolePassage3 As TypageProtocolePeseeCL
      Get
        Return _Controle3.TypeProtocole
      End Get
    End Property

    Public ReadOnly Property LibelleProtocolePassage3 As String
      Get
        Return _Controle3.LibelleTypeProtocole
      End Get
    End Property

    Public ReadOnly Property NombreVPPassage3 As Integer
      Get
        Return _Controle3.NombreVachesPresentes
      End Get
    End Property

    ''' <summary>
    ''' Same parsing rules as LibelleNombreVPPassage1, applied to the third slot.
    ''' </summary>
    <SortTypeAttribute(SortType.Int32)> _
    Public Property LibelleNombreVPPassage3 As String
      Get
        Return _Controle3.LibelleNombreVachesPresentes
      End Get
      Set(value As String)
        If value Is Nothing OrElse String.IsNullOrEmpty(value.Trim()) Then
          _Controle3.NombreVachesPresentes = Nothing
        Else
          Dim nbVP As Integer
          If Integer.TryParse(value.Trim(), nbVP) Then
            _Controle3.NombreVachesPresentes = nbVP
          End If
        End If
      End Set
    End Property

    Public ReadOnly Property IsEmptyPassage3 As Boolean
      Get
        Return _Controle3.IsEmpty
      End Get
    End Property

    ''' <summary>
    ''' Joins the labels of the non-empty visits, each followed by " - ", then appends the average
    ''' and billed cow counts.
    ''' </summary>
    Public ReadOnly Property LibelleListeControles As String
      Get
        Dim info As String = String.Empty
        If _Controle1.IsEmpty = False Then
          info &= _Controle1.LibelleComplet & " - "
        End If
        If _Controle2.IsEmpty = False Then
          info &= _Controle2.LibelleComplet & " - "
        End If
        If _Controle3.IsEmpty = False Then
          info &= _Controle3.LibelleComplet & " - "
        End If
        ' N2 shows two decimals, so an average of 45.5 appears as 45.50.
        info &= "Moy: {0:N2} Fact: {1:N2}".ToFormat(_NbVachesMoyenne, _NbVachesFacturees)
        Return info
      End Get
    End Property

    <SortTypeAttribute(SortType.Decimal)> _
    Public ReadOnly Property LibelleNombreVachesMoyenne As String
      Get
        Return _NbVachesMoyenne.ToNumberString(2)
      End Get
    End Property

    Public ReadOnly Property NombreVachesMoyenne As Decimal
      Get
        Return _NbVachesMoyenne
      End Get
    End Property

    ''' <summary>
    ''' Empty text counts as 0; text Decimal.TryParse rejects under the current culture leaves the
    ''' value unchanged. The advisory reduction is checked again in every case because it depends on
    ''' this count. For example, with a period ending in 2012, entering 38 turns
    ''' AvecReductionConseil on.
    ''' </summary>
    <SortTypeAttribute(SortType.Decimal)> _
    Public Property LibelleNombreVachesFacturees As String
      Get
        Return _NbVachesFacturees.ToNumberString(2)
      End Get
      Set(value As String)
        If String.IsNullOrEmpty(value) Then value = "0"
        Dim proto As Decimal
        If Decimal.TryParse(value, proto) AndAlso Not Object.Equals(_TypeProtocoleFacture, value) Then
          Me.OnPropertyChanging("NombreVachesFacturees", "LibelleNombreVachesFacturees")
          _NbVachesFacturees = proto
          Me.OnPropertyChanged("NombreVachesFacturees", "LibelleNombreVachesFacturees")
        End If
        CheckReductionConseil(_DtFinPeriode)
      End Set
    End Property

    Public ReadOnly Property NombreVachesFacturees As Decimal
      Get
        Return _NbVachesFacturees
      End Get
    End Property

    ''' <summary>
    ''' Calculer never sets this flag, so the user's value survives recalculation; it is only stored
    ''' and serialized.
    ''' </summary>
    Public Property SansPesee As Boolean
      Get
        Return _SansPesee
      End Get
      Set(value As Boolean)
        If Not Object.Equals(_SansPesee, value) Then
          Me.OnPropertyChanging("SansPesee")
          _SansPesee = value
          Me.OnPropertyChanged("SansPesee")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Unlike the other editable properties, the setter raises no change notification.
    ''' </summary>
    Public Property Commentaire As String
      Get
        Return _Commentaire
      End Get
      Set(value As String)
        _Commentaire = value
      End Set
    End Property

    Public ReadOnly Property BallmannExemptCotisationBase As Boolean
      Get
        Return _BallmannExemptCotisationBase
      End Get
    End Property

    Public ReadOnly Property BallmannDemiCotisationBase As Boolean
      Get
        Return _BallmannDemiCotisationBase
      End Get
    End Property

    Public ReadOnly Property ExemptLocationPreleveurRobot As Boolean
      Get
        Return _ExemptLocationPreleveurRobot
      End Get
    End Property

    Public ReadOnly Property DemiLocationPreleveurRobot As Boolean
      Get
        Return _DemiLocationPreleveurRobot
      End Get
    End Property

    Public ReadOnly Property TypeFacture As String
      Get
        Return _TypeFacture
      End Get
    End Property

    Public ReadOnly Property LibelleTypeFacture As String
      Get
        Return _LibelleTypeFacture
      End Get
    End Property

    Public ReadOnly Property SecteurCL As String
      Get
        Return _Secteur
      End Get
    End Property

    Public ReadOnly Property TypeProtocoleCalcule As TypageProtocolePeseeCL
      Get
        Return _TypeProtocoleCalcule
      End Get
    End Property

    ''' <summary>
    ''' The dictionary is built without a year; a protocol it does not contain shows as "## ERROR
    ''' ##".
    ''' </summary>
    Public ReadOnly Property LibelleTypeProtocoleCalcule As String
      Get
        Dim dico As New TypeProtocolePeseeCLDictionary()
        If Not dico.ContainsKey(_TypeProtocoleCalcule) Then Return "## ERROR ##"
        Return dico(_TypeProtocoleCalcule)
      End Get
    End Property

    ''' <summary>
    ''' Editable billed protocol; the next Calculer run overwrites it with the computed one, or with
    ''' NonDefini when a visit's protocol is invalid.
    ''' </summary>
    <SortTypeAttribute(SortType.Number)> _
    Public Property TypeProtocoleFacture As TypageProtocolePeseeCL
      Get
        Return _TypeProtocoleFacture
      End Get
      Set(value As TypageProtocolePeseeCL)
        If Not Object.Equals(_TypeProtocoleFacture, value) Then
          Me.OnPropertyChanging("TypeProtocoleFacture")
          _TypeProtocoleFacture = value
          Me.OnPropertyChanged("TypeProtocoleFacture")
        End If
      End Set
    End Property

    Public ReadOnly Property TypeConseilCalcule As TypageConseilCL
      Get
        Return _TypeConseilCalcule
      End Get
    End Property

    Public ReadOnly Property AbsenceConseilCalcule As Boolean
      Get
        ' Same three types that give zero advisory units in Calculer, without NonDefini.
        Return _TypeConseilCalcule = TypageConseilCL.AbsenceConseil Or _TypeConseilCalcule = TypageConseilCL.AbsenceConseilSuiviPrelStockage Or _TypeConseilCalcule = TypageConseilCL.ConseilAuDattSansOIT
      End Get
    End Property

    Public ReadOnly Property LibelleTypeConseilCalcule As String
      Get
        Dim dico As New TypeConseilCLDictionary()
        If Not dico.ContainsKey(_TypeConseilCalcule) Then Return "## ERROR ##"
        Return dico(_TypeConseilCalcule)
      End Get
    End Property

    ''' <summary>
    ''' Editable billed advisory type; the next Calculer run overwrites it with the unit's type, or
    ''' with NonDefini when that type is invalid for the period-end year.
    ''' </summary>
    <SortTypeAttribute(SortType.Number)> _
    Public Property TypeConseilFacture As TypageConseilCL
      Get
        Return _TypeConseilFacture
      End Get
      Set(value As TypageConseilCL)
        If Not Object.Equals(_TypeConseilFacture, value) Then
          Me.OnPropertyChanging("TypeConseilFacture")
          _TypeConseilFacture = value
          Me.OnPropertyChanged("TypeConseilFacture")
        End If
      End Set
    End Property

    Public ReadOnly Property LocationPreleveurRobotCalcule As Boolean
      Get
        Return _LocationPreleveurRobotCalcule
      End Get
    End Property

    ''' <summary>
    ''' Editable billed rental flag; Calculer resets it to the computed flag.
    ''' NombreLocationPreleveurRobotCalcule reads the computed flag, not this one.
    ''' </summary>
    Public Property LocationPreleveurRobot As Boolean
      Get
        Return _LocationPreleveurRobot
      End Get
      Set(value As Boolean)
        If Not Object.Equals(_LocationPreleveurRobot, value) Then
          Me.OnPropertyChanging("LocationPreleveurRobot")
          _LocationPreleveurRobot = value
          Me.OnPropertyChanged("LocationPreleveurRobot")
        End If
      End Set
    End Property

    Public ReadOnly Property NombreCotisationBase As Decimal
      Get
        Return _NbCotBase
      End Get
    End Property

    ''' <summary>
    ''' The exemption is checked first. For example, exemption and half-rate both active give 0,
    ''' half-rate alone gives 0.5, neither gives 1.
    ''' </summary>
    Public ReadOnly Property NombreCotisationBaseCalcule As Decimal
      Get
        If _BallmannExemptCotisationBase Then Return 0
        If _BallmannDemiCotisationBase Then Return 0.5D
        Return 1
      End Get
    End Property

    ''' <summary>
    ''' Empty text counts as 0 and unparseable text is ignored; Calculer resets the value to
    ''' NombreCotisationBaseCalcule.
    ''' </summary>
    <SortTypeAttribute(SortType.Decimal)> _
    Public Property LibelleNombreCotisationBase As String
      Get
        Return _NbCotBase.ToNumberString(2)
      End Get
      Set(value As String)
        If String.IsNullOrEmpty(value) Then value = "0"
        Dim prix As Decimal
        If Decimal.TryParse(value, prix) AndAlso Not Object.Equals(_NbCotBase, value) Then
          Me.OnPropertyChanging("NombreCotisationBase", "LibelleNombreCotisationBase")
          _NbCotBase = prix
          Me.OnPropertyChanged("NombreCotisationBase", "LibelleNombreCotisationBase")
        End If
      End Set
    End Property

    Public ReadOnly Property NombreConseilCalcule As Decimal
      Get
        Return _NbConseilCalcule
      End Get
    End Property

    <SortTypeAttribute(SortType.Decimal)> _
    Public ReadOnly Property LibelleNombreConseilCalcule As String
      Get
        Return _NbConseilCalcule.ToNumberString(2)
      End Get
    End Property

    Public ReadOnly Property AvecReductionConseil As Boolean
      Get
        Return _AvecReducConseil
      End Get
    End Property

    Public ReadOnly Property NombreConseilFacture As Decimal
      Get
        Return _NbConseilFacture
      End Get
    End Property

    ''' <summary>
    ''' Empty text counts as 0 and unparseable text is ignored; Calculer resets the value to the
    ''' computed advisory count.
    ''' </summary>
    <SortTypeAttribute(SortType.Decimal)> _
    Public Property LibelleNombreConseilFacture As String
      Get
        Return _NbConseilFacture.ToNumberString(2)
      End Get
      Set(value As String)
        If String.IsNullOrEmpty(value) Then value = "0"
        Dim prix As Decimal
        If Decimal.TryParse(value, prix) AndAlso Not Object.Equals(_NbConseilFacture, value) Then
          Me.OnPropertyChanging("NombreConseilFacture", "LibelleNombreConseilFacture")
          _NbConseilFacture = prix
          Me.OnPropertyChanged("NombreConseilFacture", "LibelleNombreConseilFacture")
        End If
      End Set
    End Property

    Public ReadOnly Property NombreLocationPreleveurRobot As Decimal
      Get
        Return _NbLocationPreleveurRobot
      End Get
    End Property

    ''' <summary>
    ''' Returning Nothing from a Decimal property yields 0. The half-rate base-cotisation flag also
    ''' halves the rental. For example, a robot protocol with no exemption and the half-location
    ''' flag gives 0.5.
    ''' </summary>
    Public ReadOnly Property NombreLocationPreleveurRobotCalcule As Decimal
      Get
        ' Check the 'Exempt'
        If _ExemptLocationPreleveurRobot Or Not _LocationPreleveurRobotCalcule Then Return Nothing
        If _BallmannDemiCotisationBase Or _DemiLocationPreleveurRobot Then Return 0.5D
        Return 1
      End Get
    End Property

    ''' <summary>
    ''' Empty text counts as 0 and unparseable text is ignored; Calculer resets the value from
    ''' NombreLocationPreleveurRobotCalcule.
    ''' </summary>
    <SortTypeAttribute(SortType.Decimal)> _
    Public Property LibelleNombreLocationPreleveurRobot As String
      Get
        Return _NbLocationPreleveurRobot.ToNumberString(2)
      End Get
      Set(value As String)
        If String.IsNullOrEmpty(value) Then value = "0"
        Dim dec As Decimal
        If Decimal.TryParse(value, dec) AndAlso Not Object.Equals(_TypeProtocoleFacture, value) Then
          Me.OnPropertyChanging("NombreLocationPreleveurRobot", "NombreLocationPreleveurRobotCalcule")
          _NbLocationPreleveurRobot = dec
          Me.OnPropertyChanged("NombreLocationPreleveurRobot", "NombreLocationPreleveurRobotCalcule")
        End If
      End Set
    End Property

#End Region

#Region " ----------==========       MÉTHODES PRIVÉES       ==========---------- "

    ''' <summary>
    ''' Recomputes every derived value from the three visit slots, the dairy unit and the complement
    ''' flags, then refreshes the errors. It runs at construction and on every Changed event of a
    ''' slot. It overwrites all billed values (cows, protocol, advisory, base cotisation, robot
    ''' rental) with their computed values, so manual edits do not survive a visit change.
    ''' </summary>
    Private Sub Calculer()

      ' Prévenir de la modif
      Me.OnPropertyChanging("NombreVachesMoyenne")
      Me.OnPropertyChanging("LibelleNombreVachesMoyenne")
      Me.OnPropertyChanging("NombreVachesFacturees")
      Me.OnPropertyChanging("LibelleNombreVachesFacturees")
      Me.OnPropertyChanging("TypeProtocoleCalcule", "LibelleTypeProtocoleCalcule", "TypeProtocoleFacture")
      Me.OnPropertyChanging("TypeConseilCalcule", "LibelleTypeConseilCalcule", "TypeConseilFacture")
      Me.OnPropertyChanging("NombreConseilCalcule", "LibelleNombreConseilCalcule", "NombreConseilFacture", "LibelleNombreConseilFacture")
      Me.OnPropertyChanging("LocationPreleveurRobotCalcule")
      Me.OnPropertyChanging("LocationPreleveurRobot")

      ' Nothing for an Integer is 0, so both counters start at zero.
      Dim totalVP As Integer = Nothing
      Dim nbPassage As Integer = Nothing
      If _Controle1.IsEmpty = False Then
        totalVP += _Controle1.NombreVachesPresentes
        nbPassage += 1
      End If
      If _Controle2.IsEmpty = False Then
        totalVP += _Controle2.NombreVachesPresentes
        nbPassage += 1
      End If
      If _Controle3.IsEmpty = False Then
        totalVP += _Controle3.NombreVachesPresentes
        nbPassage += 1
      End If
      If nbPassage = 0 Then
        _NbVachesMoyenne = 0
      Else
        ' `/` between Integers yields a Double, and flooring the hundredths truncates to two
        ' decimals. For example, 45, 46 and 46 cows give 137 / 3 = 45.666…, times 100 is 4566.66…,
        ' floored to 4566, so 45.66, where rounding would give 45.67.
        _NbVachesMoyenne = Math.Floor(CDec(totalVP / nbPassage) * 100) / 100D
      End If
      ' The billed cow count is reset to the average, discarding any manual entry.
      _NbVachesFacturees = _NbVachesMoyenne

      Dim protocole As TypageProtocolePeseeCL = TypageProtocolePeseeCL.NonDefini
      ' Calculer runs repeatedly and the visit loop below only ever sets these flags to True, so
      ' they must be cleared first.
      _ContratAvecZeroVP = False
      _ProtocoleNonValide = False
      ' With no visits, the protocol stays NonDefini, and so does the billed protocol.
      If _Controle1.IsEmpty And _Controle2.IsEmpty And _Controle3.IsEmpty Then
        _ContratDifferents = False
        protocole = TypageProtocolePeseeCL.NonDefini
      Else
        _ContratDifferents = False
        ' The first non-empty visit sets the protocol. A later visit with another protocol marks
        ' the contracts as different, unless the protocol held so far is NonDefini. In that case it
        ' is simply replaced.
        If Not _Controle1.IsEmpty Then
          If protocole <> _Controle1.TypeProtocole Then
            If protocole <> TypageProtocolePeseeCL.NonDefini Then
              _ContratDifferents = True
            End If
            protocole = _Controle1.TypeProtocole
          End If
          ' Validity is judged against each visit's own year; one invalid visit is enough to bill
          ' the protocol as NonDefini.
          If ProtocoleIsValid(_Controle1) = False Then
            _ProtocoleNonValide = True
          End If
          ' A zero-cow visit still counts in the average. For example, visits with 40 and 0 cows
          ' give an average of 20 and raise error 24.
          If _Controle1.NombreVachesPresentes = 0 Then
            _ContratAvecZeroVP = True
          End If
        End If
        If Not _Controle2.IsEmpty Then
          If protocole <> _Controle2.TypeProtocole Then
            If protocole <> TypageProtocolePeseeCL.NonDefini Then
              _ContratDifferents = True
            End If
            protocole = _Controle2.TypeProtocole
          End If
          If ProtocoleIsValid(_Controle2) = False Then
            _ProtocoleNonValide = True
          End If
          If _Controle2.NombreVachesPresentes = 0 Then
            _ContratAvecZeroVP = True
          End If
        End If
        If Not _Controle3.IsEmpty Then
          If protocole <> _Controle3.TypeProtocole Then
            If protocole <> TypageProtocolePeseeCL.NonDefini Then
              _ContratDifferents = True
            End If
            protocole = _Controle3.TypeProtocole
          End If
          If ProtocoleIsValid(_Controle3) = False Then
            _ProtocoleNonValide = True
          End If
          If _Controle3.NombreVachesPresentes = 0 Then
            _ContratAvecZeroVP = True
          End If
        End If
      End If

      ' Visits with differing protocols give NonDefini rather than picking one of them.
      _TypeProtocoleCalcule = If(_ContratDifferents, TypageProtocolePeseeCL.NonDefini, protocole)
      ' A protocol that is not valid for the visit year is billed as NonDefini, even when all visits
      ' agree on it.
      _TypeProtocoleFacture = If(_ProtocoleNonValide, TypageProtocolePeseeCL.NonDefini, _TypeProtocoleCalcule)

      ' Base cotisation units come from the complement flags: 0, 0.5 or 1.
      _NbCotBase = Me.NombreCotisationBaseCalcule()

      ' The advisory type comes from the unit's adhesion type; NonDefini and the three absence
      ' types count zero advisory units, and every other type counts one.
      _TypeConseilCalcule = _UL.TypeAdhesion
      _TypeConseilFacture = _UL.TypeAdhesion
      _ConseilNonValide = False
      _NbConseilCalcule = If(_TypeConseilCalcule = TypageConseilCL.NonDefini Or _TypeConseilCalcule = TypageConseilCL.AbsenceConseil Or _TypeConseilCalcule = TypageConseilCL.AbsenceConseilSuiviPrelStockage Or _TypeConseilCalcule = TypageConseilCL.ConseilAuDattSansOIT, 0D, 1D)
      _NbConseilFacture = _NbConseilCalcule
      ' An advisory type that is invalid for the period-end year is billed as NonDefini, while its
      ' unit count is kept.
      If ConseilIsValid(_UL, _DtFinPeriode) = False Then
        _ConseilNonValide = True
      End If
      _TypeConseilFacture = If(_ConseilNonValide, TypageConseilCL.NonDefini, _TypeConseilCalcule)
      ' The reduction reads _NbVachesFacturees, so it must run after the billed cow count has been
      ' reset above.
      CheckReductionConseil(_DtFinPeriode)

      ' Location Préleveur Robot
      _LocationPreleveurRobotCalcule = _TypeProtocoleFacture = TypageProtocolePeseeCL.AR11 Or _
                                    _TypeProtocoleFacture = TypageProtocolePeseeCL.AR12 Or _
                                    _TypeProtocoleFacture = TypageProtocolePeseeCL.BR11 Or _
                                    _TypeProtocoleFacture = TypageProtocolePeseeCL.BR12 Or _
                                    _TypeProtocoleFacture = TypageProtocolePeseeCL.AR9 Or _
                                    _TypeProtocoleFacture = TypageProtocolePeseeCL.BR9 AndAlso Not _ExemptLocationPreleveurRobot
      ' Robot rental follows the billed protocol, so a protocol billed as NonDefini never yields
      ' rental; the billed flag starts equal to the computed one.
      _LocationPreleveurRobot = _LocationPreleveurRobotCalcule
      ' The property reads _LocationPreleveurRobotCalcule, so it must follow that assignment. For
      ' example, a billed AR11 protocol with only the half-location flag gives 0.5.
      _NbLocationPreleveurRobot = Me.NombreLocationPreleveurRobotCalcule()

      ' Prévenir de la modif
      Me.OnPropertyChanged("NombreVachesMoyenne")
      Me.OnPropertyChanged("LibelleNombreVachesMoyenne")
      Me.OnPropertyChanged("NombreVachesFacturees")
      Me.OnPropertyChanged("LibelleNombreVachesFacturees")
      Me.OnPropertyChanged("TypeProtocoleCalcule", "LibelleTypeProtocoleCalcule", "TypeProtocoleFacture")
      Me.OnPropertyChanged("TypeConseilCalcule", "LibelleTypeConseilCalcule", "TypeConseilFacture")
      Me.OnPropertyChanged("NombreConseilCalcule", "LibelleNombreConseilCalcule", "NombreConseilFacture", "LibelleNombreConseilFacture")
      Me.OnPropertyChanged("LocationPreleveurRobotCalcule")
      Me.OnPropertyChanged("LocationPreleveurRobot")

      ' Errors are refreshed last so that the flags just computed are the ones reported.
      Me.RefreshErrors()
    End Sub

    ''' <summary>
    ''' NonDefini passes, as does any visit dated 2008 or earlier. A later visit passes only when
    ''' its protocol is a key of the protocol dictionary built for that visit's year; for example, a
    ''' 2009 visit whose protocol is missing from that year's dictionary sets _ProtocoleNonValide.
    ''' </summary>
    Private Shared Function ProtocoleIsValid(pass As PassageCL) As Boolean
      If pass.TypeProtocole = TypageProtocolePeseeCL.NonDefini Then Return True
      Dim protValue As TypageProtocolePeseeCL = pass.TypeProtocole
      Dim anneeControle As New Annee(pass.DateControle)
      Dim dico As New TypeProtocolePeseeCLDictionary(anneeControle)
      If anneeControle <= 2008 Then Return True
      Return dico.ContainsKey(protValue)
    End Function

    ''' <summary>
    ''' Same rule for the unit's advisory type: NonDefini passes, and so does any period ending in
    ''' 2010 or earlier. Later years require the type to be a key of the dictionary built for the
    ''' period-end year.
    ''' </summary>
    Private Shared Function ConseilIsValid(ul As UniteLaitiere, dtFinPeriode As Date) As Boolean
      If ul.TypeAdhesion = TypageConseilCL.NonDefini Then Return True
      Dim conseilValue As TypageConseilCL = ul.TypeAdhesion
      Dim anneeFin As New Annee(dtFinPeriode)
      Dim dico As New TypeConseilCLDictionary(anneeFin)
      If anneeFin <= 2010 Then Return True
      Return dico.ContainsKey(conseilValue)
    End Function

    ''' <summary>
    ''' Called from Calculer and from the billed-cow setter, using the period-end year. For example,
    ''' a period ending in 2012 with 35.5 billed cows gives True; 40 cows, 0 cows or a period ending
    ''' in 2013 give False.
    ''' </summary>
    Private Sub CheckReductionConseil(ByVal dtFinPeriode As Date)

      Dim anneeFin As New Annee(dtFinPeriode)

      Me.OnPropertyChanging("AvecReductionConseil")
      ' And and AndAlso share one precedence level and associate left, so this reads as (year test
      ' AndAlso non-zero) And below 40.
      _AvecReducConseil = (anneeFin = 2011 Or anneeFin = 2012) AndAlso _NbVachesFacturees <> 0 And _NbVachesFacturees < 40
      Me.OnPropertyChanged("AvecReductionConseil")

    End Sub

#End Region

#Region " Gestion des changements des contrôles "
    ''' <summary>
    ''' Any change to a slot's date, protocol, cow count or emptiness lands here. One date edit can
    ''' raise Changed several times (date, then protocol, then emptiness), each time re-running
    ''' Calculer.
    ''' </summary>
    Private Sub _Controle_Changed(sender As Object, e As EventArgs) Handles _Controle1.Changed, _Controle2.Changed, _Controle3.Changed
      Calculer()
    End Sub

    ''' <summary>
    ''' Relays a slot's Changing notifications under the owner's per-slot names; for example,
    ''' NombreVachesPresentes on slot 2 becomes NombreVPPassage2 and LibelleNombreVPPassage2.
    ''' numPass stays 0 for any other sender.
    ''' </summary>
    Private Sub _Controle_PropertyChanging(sender As Object, e As ComponentModel.PropertyChangingEventArgs) Handles _Controle1.PropertyChanging, _Controle2.PropertyChanging, _Controle3.PropertyChanging
      Dim numPass As Integer
      If sender Is _Controle1 Then numPass = 1
      If sender Is _Controle2 Then numPass = 2
      If sender Is _Controle3 Then numPass = 3
      If e.PropertyName = "DateControle" Then
        Me.OnPropertyChanging("DatePassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("LibelleDatePassage{0}".ToFormatInvariant(numPass))
      ElseIf e.PropertyName = "TypeContrat" Then
        Me.OnPropertyChanging("ContratPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("LibelleContratPassage{0}".ToFormatInvariant(numPass))
      ElseIf e.PropertyName = "NombreVachesPresentes" Then
        Me.OnPropertyChanging("NombreVPPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("LibelleNombreVPPassage{0}".ToFormatInvariant(numPass))
      ElseIf e.PropertyName = "IsEmpty" Then
        Me.OnPropertyChanging("IsEmptyPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("DatePassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("LibelleDatePassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("LibelleContratPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("ContratPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("NombreVPPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanging("LibelleNombreVPPassage{0}".ToFormatInvariant(numPass))
      End If
    End Sub

    ''' <summary>
    ''' Counterpart of the Changing relay for Changed notifications, with the same name mapping.
    ''' </summary>
    Private Sub _Controle_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles _Controle1.PropertyChanged, _Controle2.PropertyChanged, _Controle3.PropertyChanged
      Dim numPass As Integer
      If sender Is _Controle1 Then numPass = 1
      If sender Is _Controle2 Then numPass = 2
      If sender Is _Controle3 Then numPass = 3
      If e.PropertyName = "DateControle" Then
        Me.OnPropertyChanged("DatePassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("LibelleDatePassage{0}".ToFormatInvariant(numPass))
      ElseIf e.PropertyName = "TypeContrat" Then
        Me.OnPropertyChanged("ContratPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("LibelleContratPassage{0}".ToFormatInvariant(numPass))
      ElseIf e.PropertyName = "NombreVachesPresentes" Then
        Me.OnPropertyChanged("NombreVPPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("LibelleNombreVPPassage{0}".ToFormatInvariant(numPass))
      ElseIf e.PropertyName = "IsEmpty" Then
        Me.OnPropertyChanged("IsEmptyPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("DatePassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("LibelleDatePassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("ContratPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("LibelleContratPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("NombreVPPassage{0}".ToFormatInvariant(numPass))
        Me.OnPropertyChanged("LibelleNombreVPPassage{0}".ToFormatInvariant(numPass))
      End If
    End Sub
#End Region

    ''' <summary>
    ''' One recorded visit: its date, the protocol of the contract in force on that date, and the
    ''' cows present. The visit is empty exactly when its date is Nothing. Every real change to
    ''' these values raises Changed for the owner, besides the usual property notifications. The
    ''' period bounds are kept so that a date outside the period is refused.
    ''' </summary>
    <Serializable> Private NotInheritable Class PassageCL
      Inherits SerializablePropertyTrackingObject
      Implements ICopyable(Of PassageCL)

#Region " Variables "
      Private _DtControle As Date
      ''' <summary>
      ''' Starts as NonDefini; only LoadContratFromDate and the RefletCL constructor change it.
      ''' </summary>
      Private _TypeProtocole As TypageProtocolePeseeCL = TypageProtocolePeseeCL.NonDefini
      ''' <summary>
      ''' Mirrors whether the date is Nothing and is kept in step by MajEmpty; while it is True, the
      ''' labels return empty strings.
      ''' </summary>
      Private _IsEmpty As Boolean
      Private _NbVP As Integer
      Private _DtDebPeriode As Date
      Private _DtFinPeriode As Date
      Private _NumeroCheptel As IdentifiantCheptel
#End Region

#Region " Events "
      Public Event Changed(sender As Object, e As EventArgs)
      Private Sub OnChanged(e As EventArgs)
        RaiseEvent Changed(Me, e)
      End Sub
#End Region

#Region " Constructeurs "
      ''' <summary>
      ''' Reset runs before the object is handed back, so the events it raises have no subscriber
      ''' yet.
      ''' </summary>
      Public Sub New(numeroCheptel As IdentifiantCheptel, dtDebPeriode As Date, dtFinPeriode As Date)
        If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
        If dtDebPeriode = Nothing Then Throw New ArgumentNullException("dtDebPeriode")
        If dtFinPeriode = Nothing Then Throw New ArgumentNullException("dtFinPeriode")
        _DtDebPeriode = dtDebPeriode
        _DtFinPeriode = dtFinPeriode
        _NumeroCheptel = numeroCheptel
        Reset()
      End Sub

      ''' <summary>
      ''' Date and cow count are taken straight from the loaded visit, bypassing the setters, so the
      ''' date is not checked against the period and no Changed is raised for these assignments.
      ''' </summary>
      Public Sub New(reflet As RefletCL, dtDebPeriode As Date, dtFinPeriode As Date)
        Me.New(reflet.NumeroCheptel, dtDebPeriode, dtFinPeriode)

        _DtControle = reflet.DateControle
        ' The protocol is that of the contract in force on the visit date; no contract on that
        ' date gives NonDefini.
        Dim contrat As ContratPeseeCL = ContratPeseeCL.Load(reflet.NumeroCheptel, reflet.DateControle)
        _TypeProtocole = If(contrat Is Nothing, TypageProtocolePeseeCL.NonDefini, contrat.TypeProtocolePeseeCL)
        _NbVP = reflet.NombreVachesPresentes
        MajEmpty()
      End Sub

      Private Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
      End Sub
#End Region

#Region " Implémentations publiques et remplacements "
      <SecurityCritical>
      Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
        MyBase.GetObjectData(info, context)
      End Sub

      ''' <summary>
      ''' The write and read orders must match; the protocol is stored as its Int32 value and cast
      ''' back on read.
      ''' </summary>
      Protected Overrides Sub InternalSerializeOwnedData(writer As FastSerializer.SerializationWriter, context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        writer.WriteOptimized(_DtControle)
        writer.WriteOptimized(CInt(_TypeProtocole))
        writer.Write(_IsEmpty)
        writer.WriteOptimized(_NbVP)
        writer.WriteOptimized(_DtDebPeriode)
        writer.WriteOptimized(_DtFinPeriode)
        writer.WriteObject(_NumeroCheptel)
      End Sub

      Protected Overrides Sub InternalDeserializeOwnedData(reader As FastSerializer.SerializationReader, context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
          _DtControle = .ReadOptimizedDateTime()
          _TypeProtocole = CType(.ReadOptimizedInt32(), TypageProtocolePeseeCL)
          _IsEmpty = .ReadBoolean()
          _NbVP = .ReadOptimizedInt32()
          _DtDebPeriode = .ReadOptimizedDateTime()
          _DtFinPeriode = .ReadOptimizedDateTime()
          _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
        End With
      End Sub

      Public Function Copy() As PassageCL Implements ICopyable(Of PassageCL).Copy
        Return CType(CopyCore(), PassageCL)
      End Function

      ''' <summary>
      ''' Changed is raised before the protocol is reloaded, so the owner computes once with the old
      ''' protocol and again if the protocol changes. LoadContratFromDate and MajEmpty run even when
      ''' the date is unchanged. A date outside the period is stored, then cleared by
      ''' LoadContratFromDate; for example, with a first-quarter period, an April date leaves the
      ''' visit empty.
      ''' </summary>
      Public Property DateControle As Date
        Get
          Return _DtControle
        End Get
        Set(value As Date)
          If Not Object.Equals(_DtControle, value) Then
            Me.OnPropertyChanging("DateControle", "LibelleDateControle")
            _DtControle = value
            Me.OnChanged(EventArgs.Empty)
            Me.OnPropertyChanged("DateControle", "LibelleDateControle")
          End If
          LoadContratFromDate()
          MajEmpty()
        End Set
      End Property

      Public ReadOnly Property LibelleDateControle As String
        Get
          ' Empty visits show no date rather than the default Date value.
          If Not _IsEmpty Then Return _DtControle.ToShortDateString()
          Return String.Empty
        End Get
      End Property

      Public ReadOnly Property TypeProtocole As TypageProtocolePeseeCL
        Get
          Return _TypeProtocole
        End Get
      End Property

      Public ReadOnly Property LibelleTypeProtocole As String
        Get
          If _IsEmpty Then Return String.Empty
          Dim dico As New TypeProtocolePeseeCLDictionary()
          ' A protocol missing from the dictionary shows as "## ERROR ##".
          Return If(dico.ContainsKey(_TypeProtocole), dico(_TypeProtocole), "## ERROR ##")
        End Get
      End Property

      Public ReadOnly Property IsEmpty As Boolean
        Get
          Return _IsEmpty
        End Get
      End Property

      ''' <summary>
      ''' Changing the count alone does not change whether the visit is empty.
      ''' </summary>
      Public Property NombreVachesPresentes As Integer
        Get
          Return _NbVP
        End Get
        Set(value As Integer)
          If Not Object.Equals(_NbVP, value) Then
            Me.OnPropertyChanging("NombreVachesPresentes", "LibelleNombreVachesPresentes")
            _NbVP = value
            Me.OnChanged(EventArgs.Empty)
            Me.OnPropertyChanged("NombreVachesPresentes", "LibelleNombreVachesPresentes")
          End If
        End Set
      End Property

      Public ReadOnly Property LibelleNombreVachesPresentes As String
        Get
          ' The invariant form keeps the count free of culture-specific grouping.
          If Not _IsEmpty Then Return _NbVP.ToNumberInvariantString()
          Return String.Empty
        End Get
      End Property

      Public ReadOnly Property LibelleComplet As String
        Get
          ' Gives the date followed by the cow count, for example "(45 VP)" after the date; an
          ' empty visit gives an empty string.
          If Not _IsEmpty Then Return "{0} ({1} VP)".ToFormatInvariant(_DtControle.ToShortDateString(), _NbVP)
          Return String.Empty
        End Get
      End Property
#End Region

#Region " Méthodes publiques "
      ''' <summary>
      ''' Clearing the date through the property also sets the protocol to NonDefini, raising Changed
      ''' only for what actually changed.
      ''' </summary>
      Public Sub Reset()
        Me.DateControle = Nothing
        Me.NombreVachesPresentes = 0
        MajEmpty()
      End Sub
#End Region

#Region " Méthodes privées "
      ''' <summary>
      ''' Raises notifications and Changed only when emptiness actually flips, with Changed between
      ''' the Changing and Changed notifications.
      ''' </summary>
      Private Sub MajEmpty()
        Dim nowEmpty As Boolean = _DtControle = Nothing
        If Not Object.Equals(_IsEmpty, nowEmpty) Then
          Me.OnPropertyChanging("IsEmpty")
          _IsEmpty = nowEmpty
          Me.OnChanged(EventArgs.Empty)
          Me.OnPropertyChanged("IsEmpty")
        End If
      End Sub

      ''' <summary>
      ''' A Nothing date gives NonDefini. Otherwise the protocol is that of the contract loaded for
      ''' the herd on that date, or NonDefini when there is none.
      ''' </summary>
      Private Sub LoadContratFromDate()
        Dim typeContrat As TypageProtocolePeseeCL
        If _DtControle = Nothing Then
          typeContrat = TypageProtocolePeseeCL.NonDefini
        Else
          ' Clearing through the property re-enters this method with a Nothing date, which sets
          ' NonDefini, so the Return skips a lookup for the discarded date.
          If _DtControle < _DtDebPeriode Or _DtControle > _DtFinPeriode Then
            Me.DateControle = Nothing
            Return
          End If
          Dim contrat As ContratPeseeCL = ContratPeseeCL.Load(_NumeroCheptel, _DtControle)
          typeContrat = If(contrat Is Nothing, TypageProtocolePeseeCL.NonDefini, contrat.TypeProtocolePeseeCL)
        End If
        If Not Object.Equals(_TypeProtocole, typeContrat) Then
          Me.OnPropertyChanging("TypeProtocole", "LibelleTypeProtocole")
          _TypeProtocole = typeContrat
          Me.OnChanged(EventArgs.Empty)
          Me.OnPropertyChanged("TypeProtocole", "LibelleTypeProtocole")
        End If
      End Sub
#End Region

    End Class

  End Class

End Namespace
