' Builds one milk-recording billing row for a herd over a period and keeps its computed and billed
' values consistent. The constructor loads the data for the period: weighing contracts, advisory
' contracts, recording visits, herd complements, direct-debit authorisations and subscription
' options. It ends by calling Calculer, which derives the computed values, copies them into the
' billed values and then calls RefreshErrors to rebuild the list of anomalies. The nested
' PassageCL holds up to three recording visits. Edits made to a visit raise events that this class
' relays as its own property names, and that run Calculer again. The whole state is written and
' read back in a fixed order through the FastSerializer reader and writer.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Text
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.GestionCheptel
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process.Extractions
Imports Lordaren.InterServices.Objets

Namespace Facturation.Objets.Extractions.GaldeNia

    ''' <summary>
    ''' Keeps pairs of values: the "Calcule" fields are derived only by Calculer, and the "Facture"
    ''' fields start as copies of them and can then be edited through public setters. Any rerun of
    ''' Calculer overwrites those edits with the freshly computed values. Errors are never kept in
    ''' sync by the setters themselves; they are rebuilt as a whole by RefreshErrors.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ControleLaitierGaldeNia
        Inherits DataEntity
        Implements ICopyable(Of ControleLaitierGaldeNia), IProcessErrors


#Region " Champs privés "

        ''' <summary>
        ''' Copied from the herd at construction. The constructor, RefreshErrors and the empty
        ''' passages use it to load options, count direct-debit authorisations and look up
        ''' contracts.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _Cheptel As Cheptel
        Private _UL As UniteLaitiere
        ''' <summary>
        ''' Weighing contracts supplied by the caller, copied into a new list so that later changes
        ''' to the caller's sequence do not reach this row. The order of the list is not relied
        ''' upon, because it may be lost on deserialization.
        ''' </summary>
        Private _ContratsPesee As List(Of ContratPeseeCL)
        Private _ContratsConseil As ContratConseilCLCollection
        Private _Periode As String
        Private _DtDebPeriode As Date
        Private _DtFinPeriode As Date
        ''' <summary>
        ''' Every recording visit of the period, sorted by control date in the constructor. It may
        ''' hold more than three entries, but only the first three become passages; RefreshErrors
        ''' reports the excess as error 22.
        ''' </summary>
        Private _Passages As RefletCLCollection
        ''' <summary>
        ''' Emptied and refilled on each RefreshErrors call, so entries never accumulate across
        ''' recalculations.
        ''' </summary>
        Private _Errors As New ProcessErrorCollection

        ''' <summary>
        ''' Set only by the main constructor and absent from the serialized data, which is why
        ''' RefreshErrors falls back to loading the category again when this field is Nothing.
        ''' </summary>
        Private ReadOnly _CatPrest As CategoriePrestation
        Private _FacturationSpeciale As Boolean

        ''' <summary>
        ''' Never Nothing once the constructor has finished: missing visits are replaced by empty
        ''' passages. Their events feed the handlers at the end of the class, which relay property
        ''' names and rerun Calculer.
        ''' </summary>
        Private WithEvents _Controle1 As PassageCL
        Private WithEvents _Controle2 As PassageCL
        Private WithEvents _Controle3 As PassageCL

        ''' <summary>
        ''' Set once in the constructor, "F" for invoice or "P" for direct debit, from the number of
        ''' active direct-debit authorisations at period end.
        ''' </summary>
        Private _TypeFacture As String
        Private _LibelleTypeFacture As String

        Private _Secteur As String
        Private _NatureContrat As String

        ''' <summary>
        ''' Flags read once from herd complements active at period end. NombreCotisationBaseCalcule
        ''' and NombreLocationPreleveurRobotCalcule turn them into quantities of 0, 0.5 or 1.
        ''' </summary>
        Private _PrinonoExemptCotisationBase As Boolean
        Private _PrinonoDemiCotisationBase As Boolean
        Private _ExemptLocationPreleveurRobot As Boolean
        Private _DemiLocationPreleveurRobot As Boolean

        ''' <summary>
        ''' The computed robot-rental flag is for information only; _LocationPreleveurRobot starts
        ''' as a copy of it and the user can change it afterwards.
        ''' </summary>
        Private _LocationPreleveurRobotCalcule As Boolean
        Private _LocationPreleveurRobot As Boolean
        ''' <summary>
        ''' Set by Calculer and only read by RefreshErrors, where they become errors 23, 24, 25 and
        ''' 37.
        ''' </summary>
        Private _ContratDifferents As Boolean
        Private _ContratAvecZeroVP As Boolean
        Private _ProtocoleNonValide As Boolean
        Private _ConseilNonValide As Boolean

        ''' <summary>
        ''' Billed base-fee quantity, average cow count and billed cow count. The billed ones are
        ''' editable through their Libelle properties but are reset by Calculer.
        ''' </summary>
        Private _NbCotBase As Decimal
        Private _NbVachesMoyenne As Decimal
        Private _NbVachesFacturees As Decimal
        Private _SansPesee As Boolean

        ''' <summary>
        ''' Each pair holds the value derived by Calculer and the value to bill. The billed value
        ''' falls back to the enumeration's zero value when the derived one fails its yearly
        ''' validity check.
        ''' </summary>
        Private _TypeProtocolePeseeCalcule As TypageProtocolePeseeCL
        Private _TypeProtocolePeseeFacture As TypageProtocolePeseeCL

        Private _NbConseilCalcule As Decimal
        Private _NbConseilFacture As Decimal

        Private _TypeConseilCalcule As TypageConseilCL
        Private _TypeConseilFacture As TypageConseilCL

        Private _SubventionFamCalcule As TypeSubventionFam
        Private _SubventionFamFacture As TypeSubventionFam

        Private _AvecReducConseil As Boolean

        Private _NbLocationPreleveurRobot As Decimal

        ''' <summary>
        ''' The first Cetomir option found at period end. Calculer sets _AvecCetomir to whether one
        ''' exists, and the user can then override that flag.
        ''' </summary>
        Private _CetomirFinPeriode As OptionAboCL
        Private _AvecCetomir As Boolean

        Private _Commentaire As String

#End Region

#Region " Constructeurs "
        ''' <summary>
        ''' Validates the arguments, loads everything for the period and derives the fixed values.
        ''' It must call Calculer last, because Calculer reads the three passages, the complement
        ''' flags and the Cetomir option that are set here. It throws if the prestation category
        ''' cannot be loaded.
        ''' </summary>
        Public Sub New(ul As UniteLaitiere, chept As Cheptel, contratsPesee As IEnumerable(Of ContratPeseeCL), periode As String, dtDebPeriode As Date, dtFinPeriode As Date, facturationSpeciale As Boolean)

            If ul Is Nothing Then Throw New ArgumentNullException("ul")
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            If contratsPesee Is Nothing Then Throw New ArgumentNullException("contratsPesee")
            If periode Is Nothing Then Throw New ArgumentNullException("periode")
            ' A Date compared with Nothing is its default value, so an unset period bound is
            ' rejected the same way as a null reference.
            If dtDebPeriode = Nothing Then Throw New ArgumentNullException("dtDebPeriode")
            If dtFinPeriode = Nothing Then Throw New ArgumentNullException("dtFinPeriode")

            _FacturationSpeciale = facturationSpeciale

            _UL = ul
            _Cheptel = chept

            ' The category loaded here is reused by the direct-debit count below and, when still
            ' present, by RefreshErrors.
            _CatPrest = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageSyroren), "CLAIT")
            If _CatPrest Is Nothing Then
                Throw New InvalidOperationException("La catégorie de prestation '{0}' n'a pas pû être chargée correctement".ToFormatInvariant("CLAIT"))
            End If

            _NumeroCheptel = _Cheptel.NumeroCheptel
            _ContratsPesee = New List(Of ContratPeseeCL)(contratsPesee)

            If _ContratsPesee IsNot Nothing AndAlso _ContratsPesee.Count > 0 Then
                ' Attention, bien que la collection soit triée dans un ordre précis, on repasse une requete ORDER BY car
                ' lors de la désérialisation, le trie est perdu ...
                Dim contratsTries As IOrderedEnumerable(Of ContratPeseeCL) = _ContratsPesee.OrderBy(Of Date)(Function(c) c.DateDebutContrat)
                ' The sector and nature are taken from the contract with the latest start date.
                ' For example, with contracts starting in January and June, the June contract
                ' supplies both values. With no contracts, both become empty strings, which
                ' RefreshErrors then reports as error 27.
                _Secteur = contratsTries.ElementAtOrDefault(_ContratsPesee.Count - 1).Secteur
                _NatureContrat = contratsTries.ElementAtOrDefault(_ContratsPesee.Count - 1).NatureContrat
            Else
                _Secteur = String.Empty
                _NatureContrat = String.Empty
            End If

            ' Load may return Nothing; replacing it with an empty collection lets RefreshErrors
            ' use Count and Where without null checks.
            _ContratsConseil = ContratConseilCLCollection.Load(_Cheptel, dtDebPeriode, dtFinPeriode)
            If _ContratsConseil Is Nothing Then _ContratsConseil = ContratConseilCLCollection.NewInstance()

            _Periode = periode
            _DtDebPeriode = dtDebPeriode
            _DtFinPeriode = dtFinPeriode

            ' Counts authorisations held under the herd's own identifier. A count of zero means
            ' invoicing, and any other count means direct debit. RefreshErrors compares this with
            ' a count under the breeder identifier to raise error 12.
            If AdhesionPrelAuto.GetCount(_NumeroCheptel, _CatPrest, _DtFinPeriode, True) = 0 Then
                _TypeFacture = "F"
                _LibelleTypeFacture = "Facture"
            Else
                _TypeFacture = "P"
                _LibelleTypeFacture = "Prélèvement"
            End If

            Dim typeComplement As TypeComplementCheptel = TypeComplementCheptel.Load("FACL_BAXCO", GaldeNiaGlobals.ServiceElevageSyroren)
            ' Each complement type is loaded by its code and tested against the herd at period
            ' end. The result goes into the flag assigned on the same line, and these flags are
            ' not reread later.
            _PrinonoExemptCotisationBase = typeComplement.IsComplementActif(_Cheptel, _DtFinPeriode)

            typeComplement = TypeComplementCheptel.Load("FACL_BADCO", GaldeNiaGlobals.ServiceElevageSyroren)
            _PrinonoDemiCotisationBase = typeComplement.IsComplementActif(_Cheptel, _DtFinPeriode)

            typeComplement = TypeComplementCheptel.Load("FACL_PRXLO", GaldeNiaGlobals.ServiceElevageSyroren)
            _ExemptLocationPreleveurRobot = typeComplement.IsComplementActif(_Cheptel, _DtFinPeriode)

            typeComplement = TypeComplementCheptel.Load("FACL_DPRLO", GaldeNiaGlobals.ServiceElevageSyroren)
            _DemiLocationPreleveurRobot = typeComplement.IsComplementActif(_Cheptel, _DtFinPeriode)

            Dim actifFamP As Boolean
            Dim actifFamM As Boolean
            typeComplement = TypeComplementCheptel.Load("FACL_FAM_P", GaldeNiaGlobals.ServiceElevageSyroren)
            actifFamP = typeComplement.IsComplementActif(_Cheptel, _DtFinPeriode)
            typeComplement = TypeComplementCheptel.Load("FACL_FAM_M", GaldeNiaGlobals.ServiceElevageSyroren)
            actifFamM = typeComplement.IsComplementActif(_Cheptel, _DtFinPeriode)

            ' A herd listed as both plain and mountain cannot be billed automatically. The
            ' computed value records PlaineMontagne, but the billed value is left undefined so someone has
            ' to choose; error 41 reports it during special billing.
            If actifFamP And actifFamM Then
                _SubventionFamCalcule = TypeSubventionFam.PlaineMontagne
                _SubventionFamFacture = TypeSubventionFam.NonDefini
            ElseIf actifFamP And Not actifFamM Then
                _SubventionFamCalcule = TypeSubventionFam.Plaine
                _SubventionFamFacture = TypeSubventionFam.Plaine
            ElseIf Not actifFamP And actifFamM Then
                _SubventionFamCalcule = TypeSubventionFam.Montagne
                _SubventionFamFacture = TypeSubventionFam.Montagne
            Else
                _SubventionFamCalcule = TypeSubventionFam.Aucun
                _SubventionFamFacture = TypeSubventionFam.Aucun
            End If

            ' Visits are loaded for the period and re-sorted by control date, so that passage 1 is
            ' always the earliest. A fresh collection is built from the sorted sequence.
            _Passages = RefletCLCollection.Load(_Cheptel, dtDebPeriode, dtFinPeriode, True)
            If _Passages IsNot Nothing AndAlso _Passages.Count > 0 Then
                _Passages = RefletCLCollection.NewInstance(_Passages.OrderBy(Of Date)(Function(reflet) reflet.DateControle))
                ' Each passage built from a visit also loads the weighing contract in force on
                ' that visit's date, to get its protocol.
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
            ' Any passage without a visit becomes an empty passage. Every property below can then
            ' use _Controle1 to _Controle3 without checking for Nothing.
            If _Controle1 Is Nothing Then
                _Controle1 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)
            End If
            If _Controle2 Is Nothing Then
                _Controle2 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)
            End If
            If _Controle3 Is Nothing Then
                _Controle3 = New PassageCL(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)
            End If

            ' Only the options at period end are considered here. RefreshErrors loads them again
            ' over the whole period to warn about openings and closings (errors 51 and 52).
            Dim optionsAbo As OptionAboCLCollection = OptionAboCLCollection.Load(_NumeroCheptel, _DtFinPeriode)
            _CetomirFinPeriode = Nothing
            For Each opt As OptionAboCL In optionsAbo
                If opt.EstCetomir Then
                    _CetomirFinPeriode = opt
                    Exit For
                End If
            Next opt

            ' Computes the averages, types and billed quantities, then fills the error list.
            Calculer()
        End Sub

#End Region

#Region " Constructeurs de Serialisation "
        ''' <summary>
        ''' The base constructor drives the restoration; the fields themselves are filled by
        ''' InternalDeserializeOwnedData.
        ''' </summary>
        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical()>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes every owned field in a fixed order that InternalDeserializeOwnedData must follow
        ''' exactly. A new field has to be added at the same position in both methods, or every
        ''' later read will be misaligned.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteObject(_NumeroCheptel)
            writer.WriteObject(_Cheptel)
            writer.WriteObject(_UL)
            writer.WriteObject(_ContratsPesee)
            writer.WriteObject(_ContratsConseil)
            writer.WriteOptimized(_Periode)
            writer.WriteOptimized(_DtDebPeriode)
            writer.WriteOptimized(_DtFinPeriode)
            writer.WriteObject(_Passages)
            writer.WriteObject(_Errors)
            writer.Write(_FacturationSpeciale)
            writer.WriteObject(_Controle1)
            writer.WriteObject(_Controle2)
            writer.WriteObject(_Controle3)
            writer.WriteOptimized(_TypeFacture)
            writer.WriteOptimized(_LibelleTypeFacture)
            writer.WriteOptimized(_Secteur)
            writer.WriteOptimized(_NatureContrat)
            writer.Write(_PrinonoExemptCotisationBase)
            writer.Write(_PrinonoDemiCotisationBase)
            writer.Write(_ExemptLocationPreleveurRobot)
            writer.Write(_DemiLocationPreleveurRobot)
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
            writer.WriteObject(_TypeProtocolePeseeCalcule)
            writer.WriteObject(_TypeProtocolePeseeFacture)
            ' These two decimals go through WriteObject, unlike the other decimals, and must be
            ' read back with ReadObject and a cast to Decimal.
            writer.WriteObject(_NbConseilCalcule)
            writer.WriteObject(_NbConseilFacture)
            writer.WriteObject(_TypeConseilCalcule)
            writer.WriteObject(_TypeConseilFacture)
            writer.WriteObject(_SubventionFamCalcule)
            writer.WriteObject(_SubventionFamFacture)
            writer.Write(_AvecReducConseil)
            writer.WriteOptimized(_NbLocationPreleveurRobot)
            ' The comment goes through its property, which stores the value without raising
            ' notifications.
            writer.WriteOptimized(Commentaire)
            writer.WriteObject(_CetomirFinPeriode)
            writer.WriteObject(_AvecCetomir)
        End Sub

        ''' <summary>
        ''' Reads the fields in the same order they were written. Assigning the three WithEvents
        ''' passage fields here attaches this instance's handlers to the restored passages.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                _Cheptel = DirectCast(.ReadObject(), Cheptel)
                _UL = DirectCast(.ReadObject(), UniteLaitiere)
                _ContratsPesee = DirectCast(.ReadObject(), List(Of ContratPeseeCL))
                _ContratsConseil = DirectCast(.ReadObject(), ContratConseilCLCollection)
                _Periode = .ReadOptimizedString()
                _DtDebPeriode = .ReadOptimizedDateTime()
                _DtFinPeriode = .ReadOptimizedDateTime()
                _Passages = DirectCast(.ReadObject(), RefletCLCollection)
                _Errors = DirectCast(.ReadObject(), ProcessErrorCollection)
                _FacturationSpeciale = .ReadBoolean()
                ' Restored passages keep their IsEmpty flag and protocol exactly as they were
                ' saved; nothing is reloaded from the contracts.
                _Controle1 = DirectCast(.ReadObject(), PassageCL)
                _Controle2 = DirectCast(.ReadObject(), PassageCL)
                _Controle3 = DirectCast(.ReadObject(), PassageCL)
                _TypeFacture = .ReadOptimizedString()
                _LibelleTypeFacture = .ReadOptimizedString()
                _Secteur = .ReadOptimizedString()
                _NatureContrat = .ReadOptimizedString()
                _PrinonoExemptCotisationBase = .ReadBoolean()
                _PrinonoDemiCotisationBase = .ReadBoolean()
                _ExemptLocationPreleveurRobot = .ReadBoolean()
                _DemiLocationPreleveurRobot = .ReadBoolean()
                _LocationPreleveurRobotCalcule = .ReadBoolean
                _LocationPreleveurRobot = .ReadBoolean()
                _ContratDifferents = .ReadBoolean()
                _ContratAvecZeroVP = .ReadBoolean()
                _ProtocoleNonValide = .ReadBoolean()
                _ConseilNonValide = .ReadBoolean()
                _NbCotBase = .ReadOptimizedDecimal()
                _NbVachesMoyenne = .ReadOptimizedDecimal()
                _NbVachesFacturees = .ReadOptimizedDecimal()
                _SansPesee = .ReadBoolean()
                _TypeProtocolePeseeCalcule = DirectCast(.ReadObject(), TypageProtocolePeseeCL)
                _TypeProtocolePeseeFacture = DirectCast(.ReadObject(), TypageProtocolePeseeCL)
                _NbConseilCalcule = DirectCast(.ReadObject(), Decimal)
                _NbConseilFacture = DirectCast(.ReadObject(), Decimal)
                _TypeConseilCalcule = DirectCast(.ReadObject(), TypageConseilCL)
                _TypeConseilFacture = DirectCast(.ReadObject(), TypageConseilCL)
                _SubventionFamCalcule = DirectCast(.ReadObject(), TypeSubventionFam)
                _SubventionFamFacture = DirectCast(.ReadObject(), TypeSubventionFam)
                _AvecReducConseil = .ReadBoolean()
                _NbLocationPreleveurRobot = .ReadOptimizedDecimal()
                Commentaire = .ReadOptimizedString()
                _CetomirFinPeriode = DirectCast(.ReadObject(), OptionAboCL)
                _AvecCetomir = DirectCast(.ReadObject(), Boolean)
            End With
        End Sub
#End Region

#Region " ICopyable(Of ControleLaitierGaldeNia) "
        ''' <summary>
        ''' Shadows the base Copy so that the copy made by the base CopyCore comes back typed as
        ''' this class.
        ''' </summary>
        Public Shadows Function [Copy]() As ControleLaitierGaldeNia Implements ICopyable(Of ControleLaitierGaldeNia).Copy
            Return DirectCast(MyBase.CopyCore(), ControleLaitierGaldeNia)
        End Function
#End Region

#Region " IProcessErrors "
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

        ''' <summary>
        ''' An empty icon when the list has no entries, a red danger icon as soon as there is at
        ''' least one.
        ''' </summary>
        Public ReadOnly Property ErrorIcon As Icon Implements IProcessErrors.ErrorIcon
            Get
                If Not HasErrors Then
                    Return My.Resources.IconeVide
                Else
                    Return My.Resources.DangerRouge
                End If
            End Get
        End Property

        Public ReadOnly Property NombreErreurs As Integer Implements IProcessErrors.NombreErreurs
            Get
                Return _Errors.Count
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the whole error list from the current state. Observers are notified before the
        ''' clear and again after the last check. Codes are grouped: 1 to 6 weighing contracts, 11
        ''' and 12 holder and direct debit, 21 to 27 visits and contract nature, 31 to 38 advisory,
        ''' 41 and 42 special billing, 51 and 52 Cetomir. Calculer calls it last, after setting the
        ''' flags it reads.
        ''' </summary>
        Public Sub RefreshErrors() Implements IProcessErrors.RefreshErrors
            Dim eol1 As String = Environment.NewLine()

            OnPropertyChanging(NameOf(Errors), NameOf(HasErrors), NameOf(ErrorIcon), NameOf(NombreErreurs))
            _Errors.Clear()

            ' Counts contracts still open after period end, either with no end date or ending
            ' later. For example, one contract closed mid-period plus one with no end date gives
            ' 1, so error 2 is not raised.
            Dim nbCtrPesee As Integer = _ContratsPesee.Where(Function(c) c.DateFinContrat = Nothing OrElse c.DateFinContrat > _DtFinPeriode).Count

            If _ContratsPesee.Count = 0 Then
                _Errors.Add(1, "Aucun contrat de pesée n'est actif sur la période.")
            End If
            If nbCtrPesee > 1 Then
                _Errors.Add(2, "Plusieurs contrats de pesée sont ouverts au même moment sur la période.")
            End If

            ' Exactly one contract: it is checked for opening after the period start (error 3) and
            ' for closing before the period end (error 4). The message text depends on whether the
            ' nature is "O".
            If _ContratsPesee.Count = 1 Then
                Dim contratPesee As ContratPeseeCL = _ContratsPesee(0)
                If contratPesee.DateDebutContrat > _DtDebPeriode Then
                    If _NatureContrat = "O" Then
                        _Errors.Add(3, "Le contrat de pesée (Officiel) a été ouvert en cours de période. Date d'ouverture : {0}.", contratPesee.DateDebutContrat.ToShortDateString)
                    Else
                        _Errors.Add(3, "Le contrat de pesée (Non Officiel) a été ouvert en cours de période. Date d'ouverture : {0}.", contratPesee.DateDebutContrat.ToShortDateString)
                    End If
                End If
                If contratPesee.ContratClos AndAlso contratPesee.DateFinContrat < _DtFinPeriode Then
                    If NatureContrat = "O" Then
                        _Errors.Add(4, "Le contrat de pesée (Officiel) se termine en cours de période. Date de clôture : {0}.", contratPesee.DateFinContrat.ToShortDateString)
                    Else
                        _Errors.Add(4, "Le contrat de pesée (Non Officiel) se termine en cours de période. Date de clôture : {0}.", contratPesee.DateFinContrat.ToShortDateString)
                    End If
                End If
            Else
                ' Zero or several contracts. With zero the set stays empty and nothing is added
                ' here, since error 1 already covers that case.
                Dim dicProtoAgent As New HashSet(Of String)
                For Each contrat As ContratPeseeCL In _ContratsPesee
                    ' Each key is built from the protocol and the sector. For example, two
                    ' contracts with the same protocol under different sectors give two keys, so
                    ' error 5 lists both contracts.
                    Dim strP As String = "{0}-{1}".ToFormatInvariant(contrat.TypeProtocolePeseeCL, contrat.Secteur)
                    If Not dicProtoAgent.Contains(strP) Then
                        dicProtoAgent.Add(strP)
                    End If
                Next contrat

                If dicProtoAgent.Count > 1 Then

                    Dim sbOut As New StringBuilder
                    ' One line per contract. An open contract shows a placeholder instead of an
                    ' end date.
                    For Each contrat As ContratPeseeCL In _ContratsPesee
                        If contrat.ContratClos Then
                            sbOut.Append(eol1 & "Protocole {0}: {1} -> {2} / Agent : {3}".ToFormatInvariant(contrat.LibelleTypeProtocolePeseeCL, contrat.DateDebutContrat.ToShortDateString, contrat.DateFinContrat.ToShortDateString, contrat.Secteur))
                        Else
                            sbOut.Append(eol1 & "Protocole {0}: {1} -> {2} / Agent : {3}".ToFormatInvariant(contrat.LibelleTypeProtocolePeseeCL, contrat.DateDebutContrat.ToShortDateString, "../../....", contrat.Secteur))
                        End If
                    Next contrat
                    _Errors.Add(5, "Il y a des contrats de pesée différents (protocole et/ou secteur) en cours de période. {0}", sbOut.ToString())
                End If
            End If

            For Each contrat As ContratPeseeCL In _ContratsPesee
                If contrat.TypeProtocolePeseeCL = TypageProtocolePeseeCL.NonDefini Then
                    ' CInt of a True Boolean is -1 in Visual Basic, so Math.Abs turns the robot
                    ' flag into 1 or 0 in the detail text.
                    _Errors.Add(6, "Le type de protocole de pesée débutant le {0} n'est pas reconnu." & eol1 &
                                   "Détail : RespMesure='{1}'   NbTraiteObsv='{2}'   FreqPassage='{3}'   PresRobot='{4}' ",
                                contrat.DateDebutContrat.ToShortDateString, contrat.ResponsableMesure, contrat.CodeNombreTraiteObserve,
                                contrat.FrequencePassage, Math.Abs(CInt(contrat.PresenceRobot)))
                End If
            Next contrat


            ' A holder whose activity starts after the period start means the herd changed hands
            ' during the period.
            If _Cheptel.DateDebutActivite > _DtDebPeriode Then
                _Errors.Add(11, "Le cheptel a changé de détenteur au cours de la période. Le détenteur actuel est actif depuis le {0}.",
                            _Cheptel.DateDebutActivite.ToShortDateString)
            End If
            ' Falls back to loading the category again when _CatPrest is Nothing, as it is after
            ' deserialization.
            Dim catPrest As CategoriePrestation = If(_CatPrest, CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageSyroren), "CLAIT"))
            ' The breeder identifier is built from the herd's number and tiers type. It is counted
            ' alongside the herd identifier to detect an authorisation recorded against the wrong
            ' holder.
            Dim prelevFinPeriodeEleveur As Integer = AdhesionPrelAuto.GetCount(New IdentifiantTiers(_Cheptel.NumeroCheptel.Numero, _Cheptel.NumeroCheptel.TypeTiers), catPrest, _DtFinPeriode, True)
            Dim prelevFinPeriodeCheptel As Integer = AdhesionPrelAuto.GetCount(_Cheptel.NumeroCheptel, catPrest, _DtFinPeriode, True)
            ' For example, a breeder count of 1 with a herd count of 0 raises error 12. In that
            ' case the constructor, which counts only the herd identifier, has already chosen "F"
            ' for invoicing.
            If prelevFinPeriodeEleveur <> 0 And prelevFinPeriodeCheptel = 0 Then
                _Errors.Add(12, "Le cheptel '{0}' a une autorisation de prélèvement active pour le contrôle laitier, mais elle ne correspond pas au détenteur 'FR {1}' actif sur ce cheptel en fin de période. Par précaution, la prestation à facturer est initialisée en mode 'Facture'. Il faut corriger l'autorisation de prélèvement enregistrée et relancer la recherche pour repasser en mode 'Prélèvement'.",
                            _Cheptel.FormattedNumeroTiers, _Cheptel.NumeroCheptel.NumeroDetenteur)
            End If

            ' Missing visits count as an error only for nature "O"; other natures are reported
            ' through errors 26 and 38 instead.
            If _Controle1.IsEmpty And _Controle2.IsEmpty And _Controle3.IsEmpty And _NatureContrat = "O" Then
                _Errors.Add(21, "Aucun contrôle n'a été trouvé pour la période prise en compte.")
            End If
            ' Only the first three sorted visits are kept as passages, so any extra visit is left
            ' out of the average and reported here.
            If _Passages.Count > 3 Then
                _Errors.Add(22, "Plus de 3 contrôles ont été trouvés pour la période prise en compte.")
            End If
            If _ContratDifferents Then
                _Errors.Add(23, "Le type de protocole est différent entre les contrôles pris en compte.")
            End If
            If _ContratAvecZeroVP Then
                _Errors.Add(24, "Il y a au moins un contrôle sans vaches présentes dans la période.")
            End If

            If _ProtocoleNonValide Then
                _Errors.Add(25, "Il y a au moins un contrôle dont le type de protocole n'est pas conforme avec la carte de service en vigueur au moment du passage.")
            End If

            If _Passages.Count > 0 And _NatureContrat <> "O" Then
                _Errors.Add(26, "Il y a au moins un passage dans la période alors que cet élevage n'a pas de contrat de pesée officiel. A voir s'il faut générer une facture manuellement ou pas.")
            End If
            ' Only "O" and "A" are accepted. This includes the empty nature set by the constructor
            ' when there are no weighing contracts, which therefore always raises error 27.
            Select Case _NatureContrat
                Case "O", "A"
                    ' Ok
                Case Else
                    _Errors.Add(27, "La nature du dernier contrat de pesée (""{0}"") n'est pas reconnue.", _NatureContrat)
            End Select

            ' Same open-at-period-end count as for weighing contracts, applied to the advisory
            ' contracts loaded by the constructor.
            Dim nbCtrConseil As Integer = _ContratsConseil.Where(Function(c) c.DateFinContrat = Nothing OrElse c.DateFinContrat > _DtFinPeriode).Count
            If _ContratsConseil.Count = 0 Then
                _Errors.Add(31, "Aucun contrat de conseil n'est actif sur la période.")
            End If
            If nbCtrConseil > 1 Then
                _Errors.Add(32, "Plusieurs contrats de conseil sont ouverts au même moment sur la période.")
            End If

            ' A single advisory contract is checked for opening and closing inside the period,
            ' just like the single weighing contract above.
            If _ContratsConseil.Count = 1 Then
                Dim contratConseil As ContratConseilCL = _ContratsConseil(0)
                If contratConseil.DateDebutContrat > _DtDebPeriode Then
                    _Errors.Add(33, "Le contrat de conseil a été ouvert en cours de période. Date d'ouverture : {0}.", contratConseil.DateDebutContrat.ToShortDateString)
                End If
                If contratConseil.ContratClos AndAlso contratConseil.DateFinContrat < _DtFinPeriode Then
                    _Errors.Add(34, "Le contrat de conseil se termine en cours de période. Date de clôture : {0}.", contratConseil.DateFinContrat.ToShortDateString)
                End If
            Else
                ' Several advisory contracts are compared by advisory type only; there is no
                ' sector for them.
                Dim dicProtoAgent As New HashSet(Of TypageConseilCL)
                For Each contrat As ContratConseilCL In _ContratsConseil
                    Dim typeConv As TypageConseilCL = contrat.TypeConseilCL
                    If Not dicProtoAgent.Contains(typeConv) Then
                        dicProtoAgent.Add(typeConv)
                    End If
                Next contrat

                If dicProtoAgent.Count > 1 Then

                    Dim sbOut As New StringBuilder
                    For Each contrat As ContratConseilCL In _ContratsConseil
                        If contrat.ContratClos Then
                            sbOut.Append(eol1 & "Formule {0}: {1} -> {2}".ToFormatInvariant(contrat.LibelleTypeAdhesion, contrat.DateDebutContrat.ToShortDateString, contrat.DateFinContrat.ToShortDateString))
                        Else
                            sbOut.Append(eol1 & "Formule {0}: {1} -> {2}".ToFormatInvariant(contrat.LibelleTypeAdhesion, contrat.DateDebutContrat.ToShortDateString, "../../...."))
                        End If
                    Next contrat
                    _Errors.Add(35, "Il y a des contrats de conseil différents en cours de période. {0}", sbOut.ToString())
                End If
            End If

            For Each contrat As ContratConseilCL In _ContratsConseil
                If contrat.TypeConseilCL = TypageConseilCL.NonDefini Then
                    _Errors.Add(36, "Le type de conseil débutant le {0} n'est pas reconnu." & eol1 &
                                   "Détail : Code='{1}'   Libellé='{2}' ",
                                contrat.DateDebutContrat.ToShortDateString, contrat.CodeTypeAdhesion, contrat.LibelleTypeAdhesion)
                End If
            Next contrat

            ' The message shows the label from the dairy unit, while the flag comes from the
            ' advisory contract Calculer loaded at period end.
            If _ConseilNonValide Then
                _Errors.Add(37, "Le type de conseil ({0}) enregistré à la fin de période n'est pas conforme avec la carte de service en vigueur cette année.", _UL.LibelleTypeAdhesion)
            End If

            If _ContratsConseil.Count > 0 And _NatureContrat <> "O" Then
                _Errors.Add(38, "Il y a au moins un contrat de conseil ouvert dans la période alors que cet élevage n'a pas de contrat de pesée officiel. A voir s'il faut générer une facture manuellement ou pas.")
            End If


            ' These checks run only when the row was built for special billing. For example, an
            ' unresolved plain-and-mountain case gives error 41 and can also trigger error 42
            ' below.
            If _FacturationSpeciale Then
                If _SubventionFamCalcule = TypeSubventionFam.PlaineMontagne Then
                    _Errors.Add(41, "Impossible de déterminer la subvention France Agrimer à appliquer pour cet élevage car il est présent dans les 2 listes 'Plaine' et 'Montagne'.")
                End If
                ' Error 42 covers both an invalid or undefined advisory type and a billed advisory
                ' quantity other than 1, for each subsidy list. For example, a herd on the plain
                ' list whose computed advisory quantity is 0 gets the quantity message.
                If (_ConseilNonValide Or _TypeConseilCalcule = TypageConseilCL.NonDefini) And SubventionFamCalcule = TypeSubventionFam.Plaine Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Plaine', mais il ne reçoit aucun conseil ou le type de conseil n'est pas valide.")
                End If
                If (_ConseilNonValide Or _TypeConseilCalcule = TypageConseilCL.NonDefini) And SubventionFamCalcule = TypeSubventionFam.Montagne Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Montagne', mais il ne reçoit aucun conseil ou le type de conseil n'est pas valide.")
                End If
                If (_ConseilNonValide Or _TypeConseilCalcule = TypageConseilCL.NonDefini) And SubventionFamCalcule = TypeSubventionFam.PlaineMontagne Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Plaine' et 'Montagne', mais il ne reçoit aucun conseil ou le type de conseil n'est pas valide.")
                End If

                If _NbConseilCalcule <> 1 And SubventionFamCalcule = TypeSubventionFam.Plaine Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Plaine', mais la quantité de conseil facturée n'est pas égale à '1'.")
                End If
                If _NbConseilCalcule <> 1 And SubventionFamCalcule = TypeSubventionFam.Montagne Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Montagne', mais la quantité de conseil facturée n'est pas égale à '1'.")
                End If
                If _NbConseilCalcule <> 1 And SubventionFamCalcule = TypeSubventionFam.PlaineMontagne Then
                    _Errors.Add(42, "Cet élevage figure dans la liste à subventionner France Agrimer sur le conseil 'Plaine' et 'Montagne', mais la quantité de conseil facturée n'est pas égale à '1'.")
                End If

            End If

            ' Unlike the constructor, this loads options over the whole period, so that services
            ' opened or closed during the period can be flagged.
            Dim optionsAbo As OptionAboCLCollection = OptionAboCLCollection.Load(_NumeroCheptel, _DtDebPeriode, _DtFinPeriode)

            For Each option1 As OptionAboCL In optionsAbo
                If option1.EstCetomir Then

                    ' An opening after the period start suggests Cetomir billing may need turning
                    ' off, and a closing before the period end (error 52) suggests it may need
                    ' turning on. An option with no end date is never treated as closed.
                    If option1.DateDebutAbonnement > _DtDebPeriode Then
                        _Errors.Add(51, "Un service valide pour une facturation CETOMIR a été ouvert en cours de période ({0} - {1} -> {2}). Veuillez vérifier s'il y a lieu de désactiver la facturation CETOMIR.", option1.CodeService, option1.LibelleDateDebutAbonnement, option1.LibelleDateFinAbonnement)
                    End If
                    If option1.DateFinAbonnement <> Nothing AndAlso option1.DateFinAbonnement < _DtFinPeriode Then
                        _Errors.Add(52, "Un service valide pour une facturation CETOMIR a été fermé en cours de période ({0} - {1} -> {2}). Veuillez vérifier s'il y a lieu d'activer la facturation CETOMIR", option1.CodeService, option1.LibelleDateDebutAbonnement, option1.LibelleDateFinAbonnement)
                    End If
                Else
                    ' Ne pas tenir compte
                End If
            Next option1


            ' Notifies the four error properties together, matching the Changing call made before
            ' the list was cleared.
            OnPropertyChanged(NameOf(Errors), NameOf(HasErrors), NameOf(ErrorIcon), NameOf(NombreErreurs))
        End Sub
#End Region

#Region "Overrides"
        ''' <summary>
        ''' A row is assembled from several sources by the constructor, so it cannot be reloaded
        ''' from a single data row.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
            Get
                ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Construction from a data row is refused for the same reason: only the main constructor
        ''' builds a valid row.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As System.Data.DataRow, rowPosition As Integer)
            Throw New NotSupportedException("L'objet 'ControleLaitierGaldeNia' ne prend pas en charge la fonction 'FillEntityFromDataRow(dRow As DataRow)'.")
        End Sub
#End Region

#Region " Propriétés fonctionnelles "
        ''' <summary>
        ''' Retourne un libellé de l'identité de l'entité. Par exemple, le nom d'un éleveur pour un tiers.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return NumeroCheptel.ToString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Cheptel à facturer en Contrôle Laitier"
            End Get
        End Property

        ''' <summary>
        ''' Rows whose latest weighing contract is not "O" are locked against selection.
        ''' </summary>
        Public ReadOnly Property LockSelect As Boolean
            Get
                Return _NatureContrat <> "O"
            End Get
        End Property

        ''' <summary>
        ''' Sorted as an icon by nature. Nature "O" and nature "A" each have their own icon, and any
        ''' other value shows a question mark.
        ''' </summary>
        <SortType(SortType.Icone, "NatureContrat")> Public ReadOnly Property NatureContratIcon As Icon
            Get
                Select Case _NatureContrat
                    Case "O"
                        Return My.Resources.FCEL
                    Case "A"
                        Return My.Resources.FCEL_NO
                    Case Else
                        Return My.Resources.PointInterogation
                End Select
            End Get
        End Property

        Public ReadOnly Property NatureContrat() As String
            Get
                Return _NatureContrat
            End Get
        End Property

        ''' <summary>
        ''' Exposes the herd as its Tiers base type.
        ''' </summary>
        Public ReadOnly Property Tiers() As Tiers
            Get
                Return _Cheptel
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                If _Cheptel Is Nothing Then
                    Return Nothing
                Else
                    Return _Cheptel.NumeroCheptel
                End If
            End Get
        End Property

        Public ReadOnly Property NomEleveur() As String
            Get
                If _Cheptel IsNot Nothing Then

                    Return _Cheptel.Denomination
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property [Commune]() As String
            Get
                If _Cheptel IsNot Nothing Then
                    Return _Cheptel.Commune
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property NombreContratsPeseePeriode() As Integer
            Get
                If _ContratsPesee IsNot Nothing Then
                    Return _ContratsPesee.Count
                Else
                    Return 0
                End If
            End Get
        End Property

        Public ReadOnly Property NombreContratsConseilPeriode() As Integer
            Get
                If _ContratsConseil IsNot Nothing Then
                    Return _ContratsConseil.Count
                Else
                    Return 0
                End If
            End Get
        End Property

        Public ReadOnly Property Periode() As String
            Get
                Return _Periode
            End Get
        End Property
        Public ReadOnly Property DateDebutPeriode() As Date
            Get
                Return _DtDebPeriode
            End Get
        End Property
        Public ReadOnly Property DateFinPeriode() As Date
            Get
                Return _DtFinPeriode
            End Get
        End Property

        Public ReadOnly Property Passages() As RefletCLCollection
            Get
                Return _Passages
            End Get
        End Property

        Public ReadOnly Property NombrePassages As Integer
            Get
                If _Passages IsNot Nothing Then
                    Return _Passages.Count
                Else
                    Return 0
                End If
            End Get
        End Property


        ''' <summary>
        ''' Returns the default Date when passage 1 has no visit.
        ''' </summary>
        Public ReadOnly Property DatePassage1() As Date
            Get
                Return _Controle1.DateControle
            End Get
        End Property
        ''' <summary>
        ''' Parses with the current culture after trimming. Blank or unparsable text clears the
        ''' date, which empties the passage and, through its Changed event, reruns Calculer.
        ''' PassageCL also clears dates that fall outside the period.
        ''' </summary>
        <SortType(SortType.String)> Public Property LibelleDatePassage1() As String
            Get
                Return _Controle1.LibelleDateControle
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle1.DateControle = Nothing
                Else
                    Dim dt As Date
                    If Date.TryParse(value.Trim(), dt) Then
                        _Controle1.DateControle = dt
                    Else
                        _Controle1.DateControle = Nothing
                    End If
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

        Public ReadOnly Property NombreVPPassage1() As Integer
            Get
                Return _Controle1.NombreVachesPresentes
            End Get
        End Property
        ''' <summary>
        ''' Blank text sets the cow count to 0, unparsable text leaves it unchanged, and an
        ''' effective change reruns Calculer through the passage's Changed event.
        ''' </summary>
        <SortType(SortType.Number)> Public Property LibelleNombreVPPassage1 As String
            Get
                Return _Controle1.LibelleNombreVachesPresentes
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle1.NombreVachesPresentes = 0
                    Exit Property
                End If

                Dim int As Integer
                If Integer.TryParse(value.Trim(), int) Then
                    _Controle1.NombreVachesPresentes = int
                End If
            End Set
        End Property

        Public ReadOnly Property IsEmptyPassage1() As Boolean
            Get
                Return _Controle1.IsEmpty
            End Get
        End Property

        Public ReadOnly Property DatePassage2() As Date
            Get
                Return _Controle2.DateControle
            End Get
        End Property
        ''' <summary>
        ''' Same parsing rules as passage 1, applied to the second passage.
        ''' </summary>
        <SortType(SortType.String)> Public Property LibelleDatePassage2() As String
            Get
                Return _Controle2.LibelleDateControle
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle2.DateControle = Nothing
                Else
                    Dim dt As Date
                    If Date.TryParse(value.Trim(), dt) Then
                        _Controle2.DateControle = dt
                    Else
                        _Controle2.DateControle = Nothing
                    End If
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

        Public ReadOnly Property NombreVPPassage2() As Integer
            Get
                Return _Controle2.NombreVachesPresentes
            End Get
        End Property
        ''' <summary>
        ''' Same rules as passage 1 for the second passage's cow count.
        ''' </summary>
        <SortType(SortType.Number)> Public Property LibelleNombreVPPassage2 As String
            Get
                Return _Controle2.LibelleNombreVachesPresentes
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle2.NombreVachesPresentes = 0
                    Exit Property
                End If

                Dim int As Integer
                If Integer.TryParse(value.Trim(), int) Then
                    _Controle2.NombreVachesPresentes = int
                End If
            End Set
        End Property

        Public ReadOnly Property IsEmptyPassage2() As Boolean
            Get
                Return _Controle2.IsEmpty
            End Get
        End Property

        Public ReadOnly Property DatePassage3() As Date
            Get
                Return _Controle3.DateControle
            End Get
        End Property
        ''' <summary>
        ''' Same parsing rules as passage 1, applied to the third passage.
        ''' </summary>
        <SortType(SortType.String)> Public Property LibelleDatePassage3() As String
            Get
                Return _Controle3.LibelleDateControle
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle3.DateControle = Nothing
                Else
                    Dim dt As Date
                    If Date.TryParse(value.Trim(), dt) Then
                        _Controle3.DateControle = dt
                    Else
                        _Controle3.DateControle = Nothing
                    End If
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

        Public ReadOnly Property NombreVPPassage3() As Integer
            Get
                Return _Controle3.NombreVachesPresentes
            End Get
        End Property
        ''' <summary>
        ''' Same rules as passage 1 for the third passage's cow count.
        ''' </summary>
        <SortType(SortType.Number)> Public Property LibelleNombreVPPassage3 As String
            Get
                Return _Controle3.LibelleNombreVachesPresentes
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    _Controle3.NombreVachesPresentes = 0
                    Exit Property
                End If

                Dim int As Integer
                If Integer.TryParse(value.Trim(), int) Then
                    _Controle3.NombreVachesPresentes = int
                End If
            End Set
        End Property

        Public ReadOnly Property IsEmptyPassage3() As Boolean
            Get
                Return _Controle3.IsEmpty
            End Get
        End Property


        ''' <summary>
        ''' Builds a summary from the non-empty passages, then adds the average and the billed
        ''' count. For example, two passages with 45 and 46 cows give their two labels followed by
        ''' "Moy: 45.50 Fact: 45.50", with the decimal separator depending on culture.
        ''' </summary>
        Public ReadOnly Property LibelleListeControles() As String
            Get
                Dim rtn As String = String.Empty
                If Not _Controle1.IsEmpty Then rtn &= _Controle1.LibelleComplet & " - "
                If Not _Controle2.IsEmpty Then rtn &= _Controle2.LibelleComplet & " - "
                If Not _Controle3.IsEmpty Then rtn &= _Controle3.LibelleComplet & " - "
                rtn &= "Moy: {0:N2} Fact: {1:N2}".ToFormat(_NbVachesMoyenne, _NbVachesFacturees)
                Return rtn
            End Get
        End Property

        <SortType(SortType.DecimalNumber)> Public ReadOnly Property LibelleNombreVachesMoyenne() As String
            Get
                Return _NbVachesMoyenne.ToNumberString(2)
            End Get
        End Property
        Public ReadOnly Property NombreVachesMoyenne() As Decimal
            Get
                Return _NbVachesMoyenne
            End Get
        End Property

        ''' <summary>
        ''' Empty text is treated as "0", and the value is parsed with the current culture.
        ''' CheckReductionConseil runs afterwards whether or not the value was accepted, so the
        ''' advisory reduction follows the billed cow count. Calculer replaces this value with the
        ''' average when a passage changes.
        ''' </summary>
        <SortType(SortType.DecimalNumber)> Public Property LibelleNombreVachesFacturees() As String
            Get
                Return _NbVachesFacturees.ToNumberString(2)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then value = "0"
                Dim numValue As Decimal
                If Decimal.TryParse(value, numValue) AndAlso Not _TypeProtocolePeseeFacture.Equals(value) Then
                    OnPropertyChanging(NameOf(NombreVachesFacturees), NameOf(LibelleNombreVachesFacturees))
                    _NbVachesFacturees = numValue
                    OnPropertyChanged(NameOf(NombreVachesFacturees), NameOf(LibelleNombreVachesFacturees))
                End If
                CheckReductionConseil(_DtFinPeriode)
            End Set
        End Property

        Public ReadOnly Property NombreVachesFacturees() As Decimal
            Get
                Return _NbVachesFacturees
            End Get
        End Property

        ''' <summary>
        ''' Stored, serialized and notified; neither Calculer nor RefreshErrors reads it.
        ''' </summary>
        Public Property SansPesee() As Boolean
            Get
                Return _SansPesee
            End Get
            Set(value As Boolean)
                If Not _SansPesee.Equals(value) Then
                    OnPropertyChanging(NameOf(SansPesee))
                    _SansPesee = value
                    OnPropertyChanged(NameOf(SansPesee))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored without change notifications.
        ''' </summary>
        Public Property Commentaire() As String
            Get
                Return _Commentaire
            End Get
            Set(value As String)
                _Commentaire = value
            End Set
        End Property

        Public ReadOnly Property PrinonoExemptCotisationBase() As Boolean
            Get
                Return _PrinonoExemptCotisationBase
            End Get
        End Property
        Public ReadOnly Property PrinonoDemiCotisationBase() As Boolean
            Get
                Return _PrinonoDemiCotisationBase
            End Get
        End Property

        Public ReadOnly Property ExemptLocationPreleveurRobot() As Boolean
            Get
                Return _ExemptLocationPreleveurRobot
            End Get
        End Property
        Public ReadOnly Property DemiLocationPreleveurRobot() As Boolean
            Get
                Return _DemiLocationPreleveurRobot
            End Get
        End Property

        Public ReadOnly Property TypeFacture() As String
            Get
                Return _TypeFacture
            End Get
        End Property
        Public ReadOnly Property LibelleTypeFacture() As String
            Get
                Return _LibelleTypeFacture
            End Get
        End Property
        Public ReadOnly Property SecteurCL() As String
            Get
                Return _Secteur
            End Get
        End Property

        Public ReadOnly Property TypeProtocolePeseeCalcule() As TypageProtocolePeseeCL
            Get
                Return _TypeProtocolePeseeCalcule
            End Get
        End Property
        ''' <summary>
        ''' Looks up the label in the protocol dictionary and returns an error marker when the
        ''' computed type has no entry.
        ''' </summary>
        Public ReadOnly Property LibelleTypeProtocoleCalcule() As String
            Get
                Dim dicPres As New Elevage.Objets.Belterex.DictionarySpecialized.TypeProtocolePeseeCLDictionary
                If Not dicPres.ContainsKey(_TypeProtocolePeseeCalcule) Then
                    Return "## ERROR ##"
                End If
                Return dicPres(_TypeProtocolePeseeCalcule)
            End Get
        End Property
        ''' <summary>
        ''' The billed protocol is editable, but changing it does not recompute the robot rental;
        ''' only Calculer derives that from it.
        ''' </summary>
        <SortType(SortType.Icone)> Public Property TypeProtocolePeseeFacture() As TypageProtocolePeseeCL
            Get
                Return _TypeProtocolePeseeFacture
            End Get
            Set(value As TypageProtocolePeseeCL)
                If Not _TypeProtocolePeseeFacture.Equals(value) Then
                    OnPropertyChanging(NameOf(TypeProtocolePeseeFacture))
                    _TypeProtocolePeseeFacture = value
                    OnPropertyChanged(NameOf(TypeProtocolePeseeFacture))
                End If
            End Set
        End Property

        Public ReadOnly Property TypeConseilCalcule() As TypageConseilCL
            Get
                Return _TypeConseilCalcule
            End Get
        End Property
        ''' <summary>
        ''' True for the advisory types that bring no advisory quantity. NonDefini is not listed
        ''' here, although Calculer also bills 0 for it.
        ''' </summary>
        Public ReadOnly Property AbsenceConseilCalcule As Boolean
            Get
                Select Case _TypeConseilCalcule
                    Case TypageConseilCL.Aucun, TypageConseilCL.Formule3Ans2018, TypageConseilCL.Formule3Ans3A2014, TypageConseilCL.Formule3Ans3A2010
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Same lookup pattern as the protocol label, using the advisory dictionary and the same
        ''' error marker.
        ''' </summary>
        Public ReadOnly Property LibelleTypeConseilCalcule() As String
            Get
                Dim dicCons As New Elevage.Objets.Belterex.DictionarySpecialized.TypeConseilCLDictionary
                If Not dicCons.ContainsKey(_TypeConseilCalcule) Then
                    Return "## ERROR ##"
                End If
                Return dicCons(_TypeConseilCalcule)

            End Get
        End Property
        <SortType(SortType.Icone)> Public Property TypeConseilFacture() As TypageConseilCL
            Get
                Return _TypeConseilFacture
            End Get
            Set(value As TypageConseilCL)
                If Not _TypeConseilFacture.Equals(value) Then
                    OnPropertyChanging(NameOf(TypeConseilFacture))
                    _TypeConseilFacture = value
                    OnPropertyChanged(NameOf(TypeConseilFacture))
                End If
            End Set
        End Property

        Public ReadOnly Property SubventionFamCalcule As TypeSubventionFam
            Get
                Return _SubventionFamCalcule
            End Get
        End Property
        ''' <summary>
        ''' The label comes from the subsidy converter, so the PlaineMontagne case also has a label
        ''' even though its billed value is left undefined.
        ''' </summary>
        Public ReadOnly Property LibelleSubventionFamCalcule() As String
            Get
                Return TypeSubventionFamConverter.ToLibelle(_SubventionFamCalcule)
            End Get
        End Property
        <SortType(SortType.Icone)> Public Property SubventionFamFacture As TypeSubventionFam
            Get
                Return _SubventionFamFacture
            End Get
            Set(value As TypeSubventionFam)
                If Not _SubventionFamFacture.Equals(value) Then
                    OnPropertyChanging(NameOf(SubventionFamFacture))
                    _SubventionFamFacture = value
                    OnPropertyChanged(NameOf(SubventionFamFacture))
                End If
            End Set
        End Property

        ''' <summary> Calculée et informative. </summary>
        Public ReadOnly Property LocationPreleveurRobotCalcule As Boolean
            Get
                Return _LocationPreleveurRobotCalcule
            End Get
        End Property

        ''' <summary>
        ''' User override of the robot rental flag. Calculer resets it to the computed value.
        ''' </summary>
        Public Property LocationPreleveurRobot As Boolean
            Get
                Return _LocationPreleveurRobot
            End Get
            Set(value As Boolean)
                If Not _LocationPreleveurRobot.Equals(value) Then
                    OnPropertyChanging(NameOf(LocationPreleveurRobot))
                    _LocationPreleveurRobot = value
                    OnPropertyChanged(NameOf(LocationPreleveurRobot))
                End If
            End Set
        End Property


        Public ReadOnly Property NombreCotisationBase() As Decimal
            Get
                Return _NbCotBase
            End Get
        End Property

        ''' <summary>
        ''' The exemption wins over the half fee. For example, a herd with both complements active
        ''' gets 0, one with only the half-fee complement gets 0.5, and one with neither gets 1.
        ''' </summary>
        Public ReadOnly Property NombreCotisationBaseCalcule() As Decimal
            Get
                If _PrinonoExemptCotisationBase Then
                    Return 0
                ElseIf _PrinonoDemiCotisationBase Then
                    Return 0.5D
                Else
                    Return 1
                End If
            End Get
        End Property

        ''' <summary>
        ''' Empty text is treated as "0", and a parsable value replaces the billed base-fee quantity
        ''' that Calculer copied from NombreCotisationBaseCalcule.
        ''' </summary>
        <SortType(SortType.DecimalNumber)> Public Property LibelleNombreCotisationBase() As String
            Get
                Return _NbCotBase.ToNumberString(2)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then value = "0"
                Dim numValue As Decimal
                If Decimal.TryParse(value, numValue) AndAlso Not _NbCotBase.Equals(value) Then
                    OnPropertyChanging(NameOf(NombreCotisationBase), NameOf(LibelleNombreCotisationBase))
                    _NbCotBase = numValue
                    OnPropertyChanged(NameOf(NombreCotisationBase), NameOf(LibelleNombreCotisationBase))
                End If
            End Set
        End Property

        Public ReadOnly Property NombreConseilCalcule() As Decimal
            Get
                Return _NbConseilCalcule
            End Get
        End Property

        <SortType(SortType.DecimalNumber)> Public ReadOnly Property LibelleNombreConseilCalcule() As String
            Get
                Return _NbConseilCalcule.ToNumberString(2)
            End Get
        End Property
        Public ReadOnly Property AvecReductionConseil As Boolean
            Get
                Return _AvecReducConseil
            End Get
        End Property

        Public ReadOnly Property NombreConseilFacture() As Decimal
            Get
                Return _NbConseilFacture
            End Get
        End Property

        ''' <summary>
        ''' Same parsing as the base fee. The value overrides the billed advisory quantity until
        ''' Calculer runs again.
        ''' </summary>
        <SortType(SortType.DecimalNumber)> Public Property LibelleNombreConseilFacture() As String
            Get
                Return _NbConseilFacture.ToNumberString(2)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then value = "0"
                Dim numValue As Decimal
                If Decimal.TryParse(value, numValue) AndAlso Not _NbConseilFacture.Equals(value) Then
                    OnPropertyChanging(NameOf(NombreConseilFacture), NameOf(LibelleNombreConseilFacture))
                    _NbConseilFacture = numValue
                    OnPropertyChanged(NameOf(NombreConseilFacture), NameOf(LibelleNombreConseilFacture))
                End If
            End Set
        End Property


        Public ReadOnly Property NombreLocationPreleveurRobot() As Decimal
            Get
                Return _NbLocationPreleveurRobot
            End Get
        End Property
        ''' <summary>
        ''' Returns 0 when the herd is exempt or no rental was computed. Otherwise either the half
        ''' base fee or the half rental gives 0.5, and anything else gives 1. For example, a robot
        ''' protocol with only the half base-fee complement active gives 0.5.
        ''' </summary>
        Public ReadOnly Property NombreLocationPreleveurRobotCalcule() As Decimal
            Get
                If _ExemptLocationPreleveurRobot Or Not _LocationPreleveurRobotCalcule Then
                    Return 0
                ElseIf _PrinonoDemiCotisationBase Or _DemiLocationPreleveurRobot Then
                    Return 0.5D
                Else
                    Return 1
                End If
            End Get
        End Property

        ''' <summary>
        ''' Empty text is treated as "0". The notification names the computed property next to the
        ''' billed one, so bound views refresh both.
        ''' </summary>
        <SortType(SortType.DecimalNumber)> Public Property LibelleNombreLocationPreleveurRobot() As String
            Get
                Return _NbLocationPreleveurRobot.ToNumberString(2)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then value = "0"
                Dim numValue As Decimal
                If Decimal.TryParse(value, numValue) AndAlso Not _TypeProtocolePeseeFacture.Equals(value) Then
                    OnPropertyChanging(NameOf(NombreLocationPreleveurRobot), NameOf(NombreLocationPreleveurRobotCalcule))
                    _NbLocationPreleveurRobot = numValue
                    OnPropertyChanged(NameOf(NombreLocationPreleveurRobot), NameOf(NombreLocationPreleveurRobotCalcule))
                End If
            End Set
        End Property

        Public ReadOnly Property Cetomir As OptionAboCL
            Get
                Return _CetomirFinPeriode
            End Get
        End Property
        Public ReadOnly Property CodeServiceCetomir As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                Else
                    Return _CetomirFinPeriode.CodeService
                End If
            End Get
        End Property
        Public ReadOnly Property LibelleServiceCetomir As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                Else
                    Return _CetomirFinPeriode.LibelleService
                End If
            End Get
        End Property
        <SortType(SortType.String)> Public ReadOnly Property LibelleDateDebutCetomir As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                Else
                    Return _CetomirFinPeriode.DateDebutAbonnement.ToShortDateString()
                End If
            End Get
        End Property
        ''' <summary>
        ''' Empty both when there is no Cetomir option and when the option has no end date.
        ''' </summary>
        <SortType(SortType.String)> Public ReadOnly Property LibelleDateFinCetomir As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                ElseIf _CetomirFinPeriode.DateFinAbonnement = Nothing Then
                    Return String.Empty
                Else
                    Return _CetomirFinPeriode.DateFinAbonnement.ToShortDateString()
                End If
            End Get
        End Property
        Public ReadOnly Property LibelleFermePiloteCetomir As String
            Get
                If _CetomirFinPeriode Is Nothing Then
                    Return String.Empty
                ElseIf _CetomirFinPeriode.FermePilote Then
                    Return "Oui"
                Else
                    Return "Non"
                End If
            End Get
        End Property
        ''' <summary>
        ''' The comparison boxes both Booleans; only an actual change is notified.
        ''' </summary>
        Public Property AvecCetomir As Boolean
            Get
                Return _AvecCetomir
            End Get
            Set(value As Boolean)
                If Not Object.Equals(_AvecCetomir, value) Then
                    OnPropertyChanging(NameOf(AvecCetomir))
                    _AvecCetomir = value
                    OnPropertyChanged(NameOf(AvecCetomir))
                End If
            End Set
        End Property


#End Region

#Region " Calculs "
        ''' <summary>
        ''' Recomputes every derived value in a fixed order: average cows, weighing protocol,
        ''' Cetomir, base fee, advisory type and quantity, reduction, and robot rental. It then
        ''' notifies and rebuilds the errors. It runs from the constructor and on every Changed
        ''' event from a passage, and each run overwrites all billed values, including manual edits.
        ''' </summary>
        Private Sub Calculer()
            Dim somme As Integer
            Dim nbPass As Integer

            OnPropertyChanging(NameOf(NombreVachesMoyenne))
            OnPropertyChanging(NameOf(LibelleNombreVachesMoyenne))
            OnPropertyChanging(NameOf(NombreVachesFacturees))
            OnPropertyChanging(NameOf(LibelleNombreVachesFacturees))
            OnPropertyChanging(NameOf(TypeProtocolePeseeCalcule), NameOf(LibelleTypeProtocoleCalcule), NameOf(TypeProtocolePeseeFacture))
            OnPropertyChanging(NameOf(TypeConseilCalcule), NameOf(LibelleTypeConseilCalcule), NameOf(TypeConseilFacture))
            OnPropertyChanging(NameOf(NombreConseilCalcule), NameOf(LibelleNombreConseilCalcule), NameOf(NombreConseilFacture), NameOf(LibelleNombreConseilFacture))
            OnPropertyChanging(NameOf(LocationPreleveurRobotCalcule))
            OnPropertyChanging(NameOf(LocationPreleveurRobot))
            OnPropertyChanging(NameOf(Cetomir), NameOf(CodeServiceCetomir), NameOf(LibelleServiceCetomir), NameOf(LibelleDateDebutCetomir), NameOf(LibelleDateFinCetomir), NameOf(LibelleFermePiloteCetomir), NameOf(AvecCetomir))

            ' Only passages with a date count, so a cow count entered on a dateless passage is
            ' ignored.
            If _Controle1.IsEmpty = False Then
                somme += _Controle1.NombreVachesPresentes
                nbPass += 1
            End If
            If _Controle2.IsEmpty = False Then
                somme += _Controle2.NombreVachesPresentes
                nbPass += 1
            End If
            If _Controle3.IsEmpty = False Then
                somme += _Controle3.NombreVachesPresentes
                nbPass += 1
            End If
            If nbPass = 0 Then
                _NbVachesMoyenne = Decimal.Zero
            Else
                ' The average is truncated, not rounded, to two decimals. For example, 50, 47 and
                ' 48 cows give 145 / 3 = 48.333…, times 100 = 4833.33, floored to 4833, divided by
                ' 100 = 48.33.
                _NbVachesMoyenne = Decimal.Divide(Decimal.Floor(Decimal.Multiply(CDec(CDbl(somme) / CDbl(nbPass)), 100)), 100)

            End If
            ' The billed count starts equal to the average; the user can change it through
            ' LibelleNombreVachesFacturees.
            _NbVachesFacturees = _NbVachesMoyenne

            ' Protocole de pesée
            Dim typePrel As TypageProtocolePeseeCL = TypageProtocolePeseeCL.NonDefini
            _ContratAvecZeroVP = False
            _ProtocoleNonValide = False
            If _Controle1.IsEmpty And _Controle2.IsEmpty And _Controle3.IsEmpty Then
                _ContratDifferents = False
                typePrel = TypageProtocolePeseeCL.NonDefini
            Else
                _ContratDifferents = False
                ' The first non-empty passage sets the reference protocol. A later passage with a
                ' different protocol marks the contracts as different. For example, X then X then
                ' Y sets the flag at passage 3, and X followed by an undefined protocol also sets
                ' it.
                If Not _Controle1.IsEmpty Then
                    If typePrel <> _Controle1.TypeProtocole Then
                        If typePrel <> TypageProtocolePeseeCL.NonDefini Then
                            _ContratDifferents = True
                        End If
                        typePrel = _Controle1.TypeProtocole
                    End If
                    ' Any single passage with a protocol invalid for its year, or with zero cows
                    ' present, sets the corresponding flag for the whole row.
                    If Not ProtocoleIsValid(_Controle1) Then
                        _ProtocoleNonValide = True
                    End If

                    If _Controle1.NombreVachesPresentes = 0 Then
                        _ContratAvecZeroVP = True
                    End If
                End If
                If Not _Controle2.IsEmpty Then
                    If typePrel <> _Controle2.TypeProtocole Then
                        If typePrel <> TypageProtocolePeseeCL.NonDefini Then
                            _ContratDifferents = True
                        End If
                        typePrel = _Controle2.TypeProtocole
                    End If
                    If Not ProtocoleIsValid(_Controle2) Then
                        _ProtocoleNonValide = True
                    End If
                    If _Controle2.NombreVachesPresentes = 0 Then
                        _ContratAvecZeroVP = True
                    End If
                End If
                If Not _Controle3.IsEmpty Then
                    If typePrel <> _Controle3.TypeProtocole Then
                        If typePrel <> TypageProtocolePeseeCL.NonDefini Then
                            _ContratDifferents = True
                        End If
                        typePrel = _Controle3.TypeProtocole
                    End If
                    If Not ProtocoleIsValid(_Controle3) Then
                        _ProtocoleNonValide = True
                    End If

                    If _Controle3.NombreVachesPresentes = 0 Then
                        _ContratAvecZeroVP = True
                    End If
                End If
            End If
            ' Mixed protocols fall back to the enumeration's zero value instead of choosing one of
            ' them.
            _TypeProtocolePeseeCalcule = If(_ContratDifferents, 0, typePrel)
            ' An invalid protocol also falls back to the zero value for billing, while the
            ' computed type keeps the protocol that was detected.
            _TypeProtocolePeseeFacture = If(_ProtocoleNonValide, 0, _TypeProtocolePeseeCalcule)

            _AvecCetomir = _CetomirFinPeriode IsNot Nothing

            ' Cotisation de base
            _NbCotBase = NombreCotisationBaseCalcule

            ' Conseil
            Dim contratConseil As ContratConseilCL = ContratConseilCL.Load(_Cheptel, _DtFinPeriode)
            If contratConseil Is Nothing Then
                _TypeConseilCalcule = TypageConseilCL.NonDefini
                _TypeConseilFacture = TypageConseilCL.NonDefini
            Else
                _TypeConseilCalcule = contratConseil.TypeConseilCLSimplifie
                _TypeConseilFacture = contratConseil.TypeConseilCLSimplifie
            End If
            _ConseilNonValide = False
            ' Undefined, none and the three-year formulas give a quantity of 0; every other type
            ' gives 1.
            Select Case _TypeConseilCalcule
                Case TypageConseilCL.NonDefini, TypageConseilCL.Aucun, TypageConseilCL.Formule3Ans2018, TypageConseilCL.Formule3Ans3A2014, TypageConseilCL.Formule3Ans3A2010
                    _NbConseilCalcule = 0
                Case Else
                    _NbConseilCalcule = 1
            End Select
            _NbConseilFacture = _NbConseilCalcule

            ' Validity is checked against the year of the period end. An invalid type is billed as
            ' the zero value but keeps its computed quantity.
            If Not ConseilIsValid(_TypeConseilCalcule, _DtFinPeriode) Then
                _ConseilNonValide = True
            End If
            _TypeConseilFacture = If(_ConseilNonValide, 0, _TypeConseilCalcule)

            ' Must run after _NbVachesFacturees has been reset above, because the reduction
            ' depends on the billed cow count.
            CheckReductionConseil(_DtFinPeriode)

            ' Location préleveur robot
            _LocationPreleveurRobotCalcule = Elevage.Objets.Belterex.DictionarySpecialized.TypeProtocolePeseeCLDictionary.EstProtocoleRobot(_TypeProtocolePeseeFacture) AndAlso Not _ExemptLocationPreleveurRobot
            _LocationPreleveurRobot = _LocationPreleveurRobotCalcule
            _NbLocationPreleveurRobot = NombreLocationPreleveurRobotCalcule

            OnPropertyChanged(NameOf(NombreVachesMoyenne))
            OnPropertyChanged(NameOf(LibelleNombreVachesMoyenne))
            OnPropertyChanged(NameOf(NombreVachesFacturees))
            OnPropertyChanged(NameOf(LibelleNombreVachesFacturees))
            OnPropertyChanged(NameOf(TypeProtocolePeseeCalcule), NameOf(LibelleTypeProtocoleCalcule), NameOf(TypeProtocolePeseeFacture))
            OnPropertyChanged(NameOf(TypeConseilCalcule), NameOf(LibelleTypeConseilCalcule), NameOf(TypeConseilFacture))
            OnPropertyChanged(NameOf(NombreConseilCalcule), NameOf(LibelleNombreConseilCalcule), NameOf(NombreConseilFacture), NameOf(LibelleNombreConseilFacture))
            OnPropertyChanged(NameOf(LocationPreleveurRobotCalcule))
            OnPropertyChanged(NameOf(LocationPreleveurRobot))
            OnPropertyChanged(NameOf(Cetomir), NameOf(CodeServiceCetomir), NameOf(LibelleServiceCetomir), NameOf(LibelleDateDebutCetomir), NameOf(LibelleDateFinCetomir), NameOf(LibelleFermePiloteCetomir), NameOf(AvecCetomir))

            Me.RefreshErrors()
        End Sub

        ''' <summary>
        ''' An undefined protocol is accepted here because error 6 already reports it. Visits in
        ''' years up to 2008 are always accepted. Later years must appear in that year's protocol
        ''' dictionary.
        ''' </summary>
        Private Shared Function ProtocoleIsValid(pass As PassageCL) As Boolean
            If pass.TypeProtocole = TypageProtocolePeseeCL.NonDefini Then
                Return True
            End If
            Dim typePrest As TypageProtocolePeseeCL = pass.TypeProtocole
            Dim anneePass As New Annee(pass.DateControle)
            Dim dicTpli As New Elevage.Objets.Belterex.DictionarySpecialized.TypeProtocolePeseeCLDictionary(anneePass)

            Select Case anneePass
                Case Is <= 2008
                    Return True
                Case Else

                    Return dicTpli.ContainsKey(typePrest)
            End Select

        End Function
        ''' <summary>
        ''' The zero value is always accepted, as are years up to 2010. Later years must appear in
        ''' that year's advisory dictionary.
        ''' </summary>
        Private Shared Function ConseilIsValid(consSimplifie As TypageConseilCL, dtFinPeriode As Date) As Boolean
            If consSimplifie = 0 Then
                Return True
            End If
            Dim anneeP As New Annee(dtFinPeriode)

            Dim dic As New Elevage.Objets.Belterex.DictionarySpecialized.TypeConseilCLDictionary(anneeP)
            Select Case anneeP
                Case Is <= 2010
                    Return True
                Case Else
                    Return dic.ContainsKey(consSimplifie)
            End Select
        End Function
        ''' <summary>
        ''' The reduction applies only when the period ends in 2011 or 2012 and the billed cow count
        ''' is above zero and below 40. For example, 35.5 in 2012 gives True, while 40 or 0 gives
        ''' False.
        ''' </summary>
        Private Sub CheckReductionConseil(dtFinPeriode As Date)
            Dim anneeFin As New Annee(dtFinPeriode)

            OnPropertyChanging(NameOf(AvecReductionConseil))

            _AvecReducConseil = (anneeFin = 2011 Or anneeFin = 2012) _
                AndAlso (_NbVachesFacturees <> Decimal.Zero _
                And _NbVachesFacturees < 40)
            OnPropertyChanged(NameOf(AvecReductionConseil))
        End Sub
#End Region

#Region " Constructeurs de classes imbriquées "
        ''' <summary>
        ''' Any effective change inside a passage reruns the full calculation. One edit can raise
        ''' several Changed events, so Calculer may run more than once per edit.
        ''' </summary>
        Private Sub _Controle_Changed(sender As Object, e As EventArgs) Handles _Controle1.Changed, _Controle2.Changed, _Controle3.Changed
            Calculer()
        End Sub

        ''' <summary>
        ''' Finds which passage sent the event and relays its property name under this class's
        ''' numbered name. For example, NombreVachesPresentes on _Controle2 becomes NombreVPPassage2
        ''' and LibelleNombreVPPassage2.
        ''' </summary>
        Private Sub _Controle_PropertyChanging(sender As Object, e As PropertyChangingEventArgs) Handles _Controle1.PropertyChanging, _Controle2.PropertyChanging, _Controle3.PropertyChanging
            Dim numPassage As Integer

            If sender Is _Controle1 Then
                numPassage = 1
            End If
            If sender Is _Controle2 Then
                numPassage = 2
            End If
            If sender Is _Controle3 Then
                numPassage = 3
            End If

            Select Case e.PropertyName
                Case "DateControle"
                    OnPropertyChanging("DatePassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("LibelleDatePassage{0}".ToFormatInvariant(numPassage))
                Case "TypeProtocole"
                    OnPropertyChanging("ProtocolePassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("LibelleProtocolePassage{0}".ToFormatInvariant(numPassage))
                Case "NombreVachesPresentes"
                    OnPropertyChanging("NombreVPPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("LibelleNombreVPPassage{0}".ToFormatInvariant(numPassage))
                ' A change of emptiness affects every label of that passage, since the labels are
                ' empty while the passage is empty.
                Case "IsEmpty"

                    OnPropertyChanging("IsEmptyPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("DatePassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("LibelleDatePassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("LibelleContratPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("ContratPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("NombreVPPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanging("LibelleNombreVPPassage{0}".ToFormatInvariant(numPassage))
            End Select
        End Sub

        ''' <summary>
        ''' Mirrors the Changing handler with the same mapping, so each relayed Changing is followed
        ''' by its matching Changed.
        ''' </summary>
        Private Sub _Controle_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Controle1.PropertyChanged, _Controle2.PropertyChanged, _Controle3.PropertyChanged
            Dim numPassage As Integer

            If sender Is _Controle1 Then
                numPassage = 1
            End If
            If sender Is _Controle2 Then
                numPassage = 2
            End If
            If sender Is _Controle3 Then
                numPassage = 3
            End If

            Select Case e.PropertyName
                Case "DateControle"
                    OnPropertyChanged("DatePassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("LibelleDatePassage{0}".ToFormatInvariant(numPassage))
                Case "TypeProtocole"
                    OnPropertyChanged("ProtocolePassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("LibelleProtocolePassage{0}".ToFormatInvariant(numPassage))
                Case "NombreVachesPresentes"
                    OnPropertyChanged("NombreVPPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("LibelleNombreVPPassage{0}".ToFormatInvariant(numPassage))

                Case "IsEmpty"

                    OnPropertyChanged("IsEmptyPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("DatePassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("LibelleDatePassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("ContratPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("LibelleContratPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("NombreVPPassage{0}".ToFormatInvariant(numPassage))
                    OnPropertyChanged("LibelleNombreVPPassage{0}".ToFormatInvariant(numPassage))
            End Select
        End Sub


        ''' <summary>
        ''' One recording visit: its date, the weighing protocol in force on that date and the cows
        ''' present. A passage counts as empty exactly when its date has the default value.
        ''' </summary>
        <Serializable()>
        Private NotInheritable Class PassageCL
            Inherits SerializablePropertyTrackingObject
            Implements ICopyable(Of PassageCL)

            ''' <summary>
            ''' The period bounds and herd number are kept so that a date typed later can be
            ''' range-checked and its contract looked up.
            ''' </summary>
            Private _DtControle As Date
            Private _TypeProtocole As TypageProtocolePeseeCL
            Private _IsEmpty As Boolean
            Private _NbVP As Integer
            Private _DtDebPeriode As Date
            Private _DtFinPeriode As Date
            Private _NumeroCheptel As IdentifiantCheptel

            ''' <summary>
            ''' Raised on every effective change of date, cow count, protocol or emptiness. The
            ''' owning row handles it by running Calculer.
            ''' </summary>
            Public Event Changed(sender As Object, e As EventArgs)
            Private Sub OnChanged(e As EventArgs)
                RaiseEvent Changed(Me, e)
            End Sub

            ''' <summary>
            ''' Builds an empty passage. Reset finds the date already at its default, so only
            ''' MajEmpty changes state, turning IsEmpty to True. No owner handler is attached yet at
            ''' this point, so these events go unheard.
            ''' </summary>
            Public Sub New(numeroCheptel As IdentifiantCheptel, ByVal dtDebPeriode As Date, ByVal dtFinPeriode As Date)
                If numeroCheptel Is Nothing Then
                    Throw New ArgumentNullException("numeroCheptel")
                End If
                If dtDebPeriode = Nothing Then
                    Throw New ArgumentNullException("dtDebPeriode")
                End If
                If dtFinPeriode = Nothing Then
                    Throw New ArgumentNullException("dtFinPeriode")
                End If

                _TypeProtocole = Nothing
                _DtDebPeriode = dtDebPeriode
                _DtFinPeriode = dtFinPeriode
                _NumeroCheptel = numeroCheptel

                Reset()
            End Sub

            ''' <summary>
            ''' Starts from an empty passage, then sets the date directly. This skips the period
            ''' range check that the DateControle setter performs; the protocol comes from the
            ''' contract in force on the visit date.
            ''' </summary>
            Public Sub New(reflet As RefletCL, ByVal dtDebPeriode As Date, ByVal dtFinPeriode As Date)
                Me.New(reflet.NumeroCheptel, dtDebPeriode, dtFinPeriode)
                _DtControle = reflet.DateControle

                Dim contrat As ContratPeseeCL = ContratPeseeCL.Load(reflet.NumeroCheptel, reflet.DateControle)
                _TypeProtocole = If(contrat Is Nothing, Nothing, contrat.TypeProtocolePeseeCL)

                _NbVP = reflet.NombreVachesPresentes
                MajEmpty()
            End Sub

#Region " Constructeurs de Serialisation "
            Private Sub New(info As SerializationInfo, context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <SecurityCritical()>
            Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub
            Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
                If writer Is Nothing Then
                    Throw New ArgumentNullException("writer")
                End If
                MyBase.InternalSerializeOwnedData(writer, context)
                With writer
                    .WriteOptimized(_DtControle)
                    ' The protocol is stored as its integer value and converted back to the
                    ' enumeration on read.
                    .WriteOptimized(CInt(_TypeProtocole))
                    .Write(_IsEmpty)
                    .WriteOptimized(_NbVP)
                    .WriteOptimized(_DtDebPeriode)
                    .WriteOptimized(_DtFinPeriode)
                    .WriteObject(_NumeroCheptel)
                End With
            End Sub

            Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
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

#Region " ICopyable(Of PassageCL) "
            Public Shadows Function [Copy]() As PassageCL Implements ICopyable(Of PassageCL).Copy
                Return DirectCast(MyBase.CopyCore(), PassageCL)
            End Function
#End Region

#Region " Propriétés "

            ''' <summary>
            ''' The setter always reloads the protocol and updates emptiness, even when the date is
            ''' unchanged. An out-of-period date is cleared by LoadContratFromDate.
            ''' </summary>
            Public Property DateControle() As Date
                Get
                    Return _DtControle
                End Get
                Set(value As Date)
                    If Not _DtControle.Equals(value) Then
                        OnPropertyChanging("DateControle", "LibelleDateControle")
                        _DtControle = value
                        OnChanged(EventArgs.Empty)
                        OnPropertyChanged("DateControle", "LibelleDateControle")
                    End If

                    LoadContratFromDate()
                    MajEmpty()
                End Set
            End Property
            Public ReadOnly Property LibelleDateControle() As String
                Get
                    If _IsEmpty Then
                        Return String.Empty
                    Else
                        Return _DtControle.ToShortDateString
                    End If
                End Get
            End Property

            Public ReadOnly Property TypeProtocole As TypageProtocolePeseeCL
                Get
                    Return _TypeProtocole
                End Get
            End Property

            Public ReadOnly Property LibelleTypeProtocole As String
                Get
                    If _IsEmpty Then
                        Return String.Empty
                    Else
                        Dim dicProt As New Elevage.Objets.Belterex.DictionarySpecialized.TypeProtocolePeseeCLDictionary
                        If dicProt.ContainsKey(_TypeProtocole) Then
                            Return dicProt.Item(_TypeProtocole)
                        Else
                            Return "## ERROR ##"
                        End If
                    End If
                End Get
            End Property

            Public ReadOnly Property IsEmpty() As Boolean
                Get
                    Return _IsEmpty
                End Get
            End Property

            ''' <summary>
            ''' Changing the cow count does not affect emptiness, which depends only on the date.
            ''' </summary>
            Public Property NombreVachesPresentes() As Integer
                Get
                    Return _NbVP
                End Get
                Set(value As Integer)
                    If Not _NbVP.Equals(value) Then
                        OnPropertyChanging("NombreVachesPresentes", "LibelleNombreVachesPresentes")
                        _NbVP = value
                        OnChanged(EventArgs.Empty)
                        OnPropertyChanged("NombreVachesPresentes", "LibelleNombreVachesPresentes")
                    End If
                End Set
            End Property
            Public ReadOnly Property LibelleNombreVachesPresentes() As String
                Get
                    If _IsEmpty Then
                        Return String.Empty
                    Else
                        Return _NbVP.ToNumberInvariantString()
                    End If
                End Get
            End Property

            Public ReadOnly Property LibelleComplet() As String
                Get
                    If _IsEmpty Then
                        Return String.Empty
                    Else
                        Return "{0} ({1} VP)".ToFormatInvariant(_DtControle.ToShortDateString, _NbVP)
                    End If
                End Get
            End Property
#End Region

#Region " Méthodes "
            ''' <summary>
            ''' Clears the date through the setter, which also reloads the protocol and updates
            ''' emptiness, then zeroes the cow count.
            ''' </summary>
            Public Sub Reset()
                DateControle = Nothing
                NombreVachesPresentes = 0

                MajEmpty()
            End Sub

            ''' <summary>
            ''' Raises Changing, Changed and PropertyChanged only when the emptiness state actually
            ''' flips.
            ''' </summary>
            Private Sub MajEmpty()
                Dim isEmptyNew As Boolean = _DtControle = Nothing
                If Not _IsEmpty.Equals(isEmptyNew) Then
                    OnPropertyChanging("IsEmpty")
                    _IsEmpty = isEmptyNew
                    OnChanged(EventArgs.Empty)
                    OnPropertyChanged("IsEmpty")
                End If
            End Sub

            ''' <summary>
            ''' Derives the protocol from the contract in force on the current date. With no date,
            ''' or no contract on that date, it becomes the zero value.
            ''' </summary>
            Private Sub LoadContratFromDate()
                Dim contratPeseeAPrendreEnCompte As TypageProtocolePeseeCL
                If _DtControle = Nothing Then
                    contratPeseeAPrendreEnCompte = Nothing
                Else
                    ' A date outside the period is cleared through the setter, which reruns this
                    ' method with no date and then empties the passage. For example, with a
                    ' January-to-March period, an April date is wiped.
                    If _DtControle < _DtDebPeriode Or _DtControle > _DtFinPeriode Then
                        DateControle = Nothing
                        Exit Sub
                    End If

                    Dim contrat As ContratPeseeCL = ContratPeseeCL.Load(_NumeroCheptel, _DtControle)
                    contratPeseeAPrendreEnCompte = If(contrat Is Nothing, Nothing, contrat.TypeProtocolePeseeCL)
                End If
                ' The protocol is replaced and events are raised only when the type found differs
                ' from the current one.
                If Not _TypeProtocole.Equals(contratPeseeAPrendreEnCompte) Then
                    OnPropertyChanging("TypeProtocole", "LibelleTypeProtocole")
                    _TypeProtocole = contratPeseeAPrendreEnCompte
                    OnChanged(EventArgs.Empty)
                    OnPropertyChanged("TypeProtocole", "LibelleTypeProtocole")
                End If
            End Sub
#End Region

        End Class
#End Region

    End Class
End Namespace
