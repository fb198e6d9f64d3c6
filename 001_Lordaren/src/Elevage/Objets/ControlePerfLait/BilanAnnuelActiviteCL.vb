Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports System.Runtime.Serialization

Namespace Elevage.Objets.ControlePerfLait
    ''' <summary>
    ''' Yearly activity report for one sector and one year. Declared time is stored per month, and
    ''' the running totals and balances are derived from it by Recalcul.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BilanAnnuelActiviteCL
        Inherits BaseEntity
        Implements ICopyable(Of BilanAnnuelActiviteCL)

#Region "Enumerations"

#Region "Classes privées"
        ''' <summary>
        ''' Classe privée définissant des dictionnaires particuliers permettant le stockage des DureeActiviteCL par mois 
        ''' </summary>
        <Serializable()>
        Private NotInheritable Class BilanMensuelActiviteCLDictionnary
            Inherits Dictionary(Of NomMois, DureeActiviteCL)

            ''' <summary>
            ''' An empty dictionary gives a zero duration, not Nothing. This is why AnneeDuree and
            ''' AnneeSolde always return a value while the monthly properties can return Nothing.
            ''' </summary>
            ReadOnly Property Total As DureeActiviteCL
                Get
                    Dim res As New DureeActiviteCL(0)
                    For Each bilan As DureeActiviteCL In Values
                        res += bilan
                    Next
                    Return res
                End Get
            End Property
        End Class
#End Region
#End Region

#Region "Declaration des variables"
        Private _Controleur As Belterex.Secteur
        Private _Annee As Annee
        Private _BilansDuree As BilanMensuelActiviteCLDictionnary
        Private _BilansCumul As BilanMensuelActiviteCLDictionnary
        Private _BilansSolde As BilanMensuelActiviteCLDictionnary
        Private _BilansCumulSolde As BilanMensuelActiviteCLDictionnary

        ''' <summary>
        ''' Cette variable S'utilise uniquement si le bilan annuel d'activité ne correspond pas au courant. dans le cas où on égale True, il sera pas tenu compte les JO du mois de déclaration si ce mois n'est pas sous forme consultable et donc dans le cas ou la DA du mois n'est pas disponible.
        ''' </summary>
        Private _SansMoisCourant As Boolean
        ''' <summary>
        ''' While True, Recalcul returns without doing anything, so batch loads recompute once at
        ''' the end instead of after every bilan. The flag is serialised, so a copy or a
        ''' deserialised instance keeps its state.
        ''' </summary>
        Private _BLockRecalcul As Boolean
        Private _Zone As ZoneCL

#End Region

#Region "Constructeurs"
        ''' <summary>
        ''' Crée un bilan annuel d'activité de conseil laitier
        ''' </summary>
        ''' <param name="sect">Secteur associé à l'activité</param>
        ''' <param name="an">Année du bilan annuel d'activité</param>
        Public Sub New(ByVal sect As Belterex.Secteur, ByVal an As Annee, sansMoisCourant As Boolean)
            MyBase.New()

            ' Every other member dereferences the sector and the year, so both are required here.
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            _Controleur = sect
            _Annee = an
            _BilansDuree = New BilanMensuelActiviteCLDictionnary
            _BilansCumul = New BilanMensuelActiviteCLDictionnary
            _BilansSolde = New BilanMensuelActiviteCLDictionnary
            _BilansCumulSolde = New BilanMensuelActiviteCLDictionnary
            _SansMoisCourant = sansMoisCourant
            _BLockRecalcul = False
        End Sub

        ''' <summary>
        ''' Constructeur utilisé pour la déserialization
        ''' </summary>
        ''' <param name="info">Données de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Only the base data goes through this path. The fields of this class are written by
        ''' InternalSerializeOwnedData.
        ''' </summary>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Serialisation Win"
        ''' <summary>
        ''' Sérialise les données de cette entité métier
        ''' </summary>
        ''' <param name="writer">Writer utilisé pour la sérialisation</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            ' The order of these writes must match the reads in InternalDeserializeOwnedData field
            ' for field. A new field must be appended at the same position in both methods.
            writer.WriteObject(_Controleur)
            writer.WriteObject(_Annee)
            writer.WriteObject(_BilansDuree)
            writer.WriteObject(_BilansCumul)
            writer.WriteObject(_BilansSolde)
            writer.WriteObject(_BilansCumulSolde)
            ' The booleans are written with Write, not WriteObject, and must be read back with
            ' ReadBoolean.
            writer.Write(_SansMoisCourant)
            writer.Write(_BLockRecalcul)
            writer.WriteObject(_Zone)
        End Sub

        ''' <summary>
        ''' Désérialise les données de cette entité métier
        ''' </summary>
        ''' <param name="reader">Reader utilisé pour la désérialisation</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Mirrors the write order exactly. Any mismatch shifts every following field and makes
            ' the casts fail.
            With reader
                _Controleur = CType(.ReadObject, Belterex.Secteur)
                _Annee = CType(.ReadObject, Annee)
                _BilansDuree = CType(.ReadObject, BilanMensuelActiviteCLDictionnary)
                _BilansCumul = CType(.ReadObject, BilanMensuelActiviteCLDictionnary)
                _BilansSolde = CType(.ReadObject, BilanMensuelActiviteCLDictionnary)
                _BilansCumulSolde = CType(.ReadObject, BilanMensuelActiviteCLDictionnary)
                _SansMoisCourant = .ReadBoolean
                _BLockRecalcul = .ReadBoolean
                _Zone = CType(.ReadObject, ZoneCL)
            End With
        End Sub
#End Region

#Region "Implementation ICopyable"
        Public Function Copy() As BilanAnnuelActiviteCL Implements ICopyable(Of BilanAnnuelActiviteCL).Copy
            Return CType(CopyCore(), BilanAnnuelActiviteCL)
        End Function
#End Region

#Region "Propriétés"
        ''' <summary>
        ''' The controller number and the year number are joined by a hyphen.
        ''' </summary>
        Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return "{0}-{1}".ToFormatInvariant(_Controleur.NumeroControleur, _Annee.AnneeNumber)
            End Get
        End Property

        Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Bilan annuel d'activité CL"
            End Get
        End Property

        ''' <summary>
        ''' Obtient le numéro de secteur de l'activité
        ''' </summary>
        ''' <value>Une valeur de type String decrivant le numéro du secteur</value>
        ''' <returns>La propriété retourne une valeur de type String contenant le numéro de secteur l'activité</returns>
        ReadOnly Property NumeroControleur As String
            Get
                Return _Controleur.NumeroControleur
            End Get
        End Property

        ReadOnly Property NumeroSecteur As String
            Get
                Return _Controleur.NumeroSecteur
            End Get
        End Property

        ''' <summary>
        ''' Obtient le Controleur associé à l'activité
        ''' </summary>
        ''' <value>Une valeur de type Controleur représentant le Controleur</value>
        ''' <returns>La propriété retourne une valeur de type Controleur contenant le Controleur de l'activité</returns>
        ReadOnly Property Controleur As Belterex.Secteur
            Get
                Return _Controleur
            End Get
        End Property

        ''' <summary>
        ''' Obtient le nom du Controleur associé à l'activité
        ''' </summary>
        ''' <value>Une valeur de type String représentant le nom du Controleur</value>
        ''' <returns>La propriété retourne une valeur de type String contenant le nom du Controleur de l'activité</returns>
        ReadOnly Property NomControleur As String
            Get
                Return If(_Controleur IsNot Nothing, _Controleur.NomControleur, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Obtient le nom du Controleur associé à l'activité avec ses prénoms
        ''' </summary>
        ''' <value>Une valeur de type String représentant le nom + prénoms du Controleur</value>
        ''' <returns>La propriété retourne une valeur de type String contenant le nom + prénoms du Controleur de l'activité</returns>
        ReadOnly Property NomControleurComplet As String
            Get
                Return If(_Controleur IsNot Nothing, _Controleur.NomControleurComplet, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' obtient la zone de conseil laitier dans laquelle évolue le secteur
        ''' </summary>
        ''' <value>Zone de conseil laitier concernée par cette DA</value>
        ''' <returns>Retourne la zone de conseil laitier de la DA</returns>
        ReadOnly Property Zone As ZoneCL
            Get
                ' A missing zone, or one whose IdZoneCL is 0, counts as not loaded, so the lookup
                ' runs again on the next access. When no agent zone is found, ZoneCL.EmptyZone is
                ' cached.
                If _Zone Is Nothing OrElse _Zone.IdZoneCL = 0 Then
                    Dim agentZone As AgentZoneCL = AgentZoneCL.Load(NumeroSecteur)
                    _Zone = If(agentZone Is Nothing, ZoneCL.EmptyZone, agentZone.Zone)
                    If _Zone Is Nothing Then _Zone = ZoneCL.EmptyZone
                End If
                Return _Zone
            End Get
        End Property

        ReadOnly Property ZoneLibelle As String
            Get
                Return Zone.Libelle
            End Get
        End Property

        ''' <summary>
        ''' Obtient l'année du bilan d'activité
        ''' </summary>
        ''' <value>Une valeur de type Annee representant l'année</value>
        ''' <returns>La propriété retourne un type Annee representant l'année du bilan</returns>
        ReadOnly Property Annee As Annee
            Get
                Return _Annee
            End Get
        End Property

        ''' <summary>
        '''  obtient le DureeActiviteCL de janvier
        ''' </summary>
        ''' <value>Bilan d'activité de janvier</value>
        ''' <returns>Retourne le DureeActiviteCL de janvier</returns>
        ReadOnly Property JanvierDuree As DureeActiviteCL
            Get
                ' Returns Nothing when no time was declared for the month. With _SansMoisCourant
                ' set, the current month is never stored here.
                If Not _BilansDuree.ContainsKey(NomMois.Janvier) Then Return Nothing
                Return _BilansDuree(NomMois.Janvier)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de février
        ''' </summary>
        ''' <value>Bilan d'activité de février</value>
        ''' <returns>Retourne le DureeActiviteCL de février</returns>
        ReadOnly Property FevrierDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Fevrier) Then Return Nothing
                Return _BilansDuree(NomMois.Fevrier)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de mars
        ''' </summary>
        ''' <value>Bilan d'activité de mars</value>
        ''' <returns>Retourne le DureeActiviteCL de mars</returns>
        ReadOnly Property MarsDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Mars) Then Return Nothing
                Return _BilansDuree(NomMois.Mars)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'avril
        ''' </summary>
        ''' <value>Bilan d'activité d'avril</value>
        ''' <returns>Retourne le DureeActiviteCL d'avril</returns>
        ReadOnly Property AvrilDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Avril) Then Return Nothing
                Return _BilansDuree(NomMois.Avril)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de mai
        ''' </summary>
        ''' <value>Bilan d'activité de mai</value>
        ''' <returns>Retourne le DureeActiviteCL de mai</returns>
        ReadOnly Property MaiDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Mai) Then Return Nothing
                Return _BilansDuree(NomMois.Mai)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de juin
        ''' </summary>
        ''' <value>Bilan d'activité de juin</value>
        ''' <returns>Retourne le DureeActiviteCL de juin</returns>
        ReadOnly Property JuinDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Juin) Then Return Nothing
                Return _BilansDuree(NomMois.Juin)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de juillet
        ''' </summary>
        ''' <value>Bilan d'activité de juillet</value>
        ''' <returns>Retourne le DureeActiviteCL de juillet</returns>
        ReadOnly Property JuilletDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Juillet) Then Return Nothing
                Return _BilansDuree(NomMois.Juillet)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'août
        ''' </summary>
        ''' <value>Bilan d'activité d'août</value>
        ''' <returns>Retourne le DureeActiviteCL d'août</returns>
        ReadOnly Property AoutDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Aout) Then Return Nothing
                Return _BilansDuree(NomMois.Aout)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de septembre
        ''' </summary>
        ''' <value>Bilan d'activité de septembre</value>
        ''' <returns>Retourne le DureeActiviteCL de septembre</returns>
        ReadOnly Property SeptembreDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Septembre) Then Return Nothing
                Return _BilansDuree(NomMois.Septembre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'octobre
        ''' </summary>
        ''' <value>Bilan d'activité d'octobre</value>
        ''' <returns>Retourne le DureeActiviteCL d'octobre</returns>
        ReadOnly Property OctobreDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Octobre) Then Return Nothing
                Return _BilansDuree(NomMois.Octobre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de novembre
        ''' </summary>
        ''' <value>Bilan d'activité de novembre</value>
        ''' <returns>Retourne le DureeActiviteCL de novembre</returns>
        ReadOnly Property NovembreDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Novembre) Then Return Nothing
                Return _BilansDuree(NomMois.Novembre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de décembre
        ''' </summary>
        ''' <value>Bilan d'activité de décembre</value>
        ''' <returns>Retourne le DureeActiviteCL de décembre</returns>
        ReadOnly Property DecembreDuree As DureeActiviteCL
            Get
                If Not _BilansDuree.ContainsKey(NomMois.Decembre) Then Return Nothing
                Return _BilansDuree(NomMois.Decembre)
            End Get
        End Property

        ''' <summary>
        ''' Sums every stored month, including months that Recalcul skips for lack of an activity
        ''' rate. It can therefore exceed AnneeCumul.
        ''' </summary>
        ReadOnly Property AnneeDuree As DureeActiviteCL
            Get
                Return _BilansDuree.Total
            End Get
        End Property

        ''' <summary>
        '''  obtient le DureeActiviteCL de janvier
        ''' </summary>
        ''' <value>Bilan d'activité de janvier</value>
        ''' <returns>Retourne le DureeActiviteCL de janvier</returns>
        ReadOnly Property JanvierCumul As DureeActiviteCL
            Get
                ' Returns Nothing for future months and for months without an activity rate. It
                ' also returns Nothing while the running total is still zero, for example in
                ' months before the first declared time.
                If Not _BilansCumul.ContainsKey(NomMois.Janvier) Then Return Nothing
                Return _BilansCumul(NomMois.Janvier)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de février
        ''' </summary>
        ''' <value>Bilan d'activité de février</value>
        ''' <returns>Retourne le DureeActiviteCL de février</returns>
        ReadOnly Property FevrierCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Fevrier) Then Return Nothing
                Return _BilansCumul(NomMois.Fevrier)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de mars
        ''' </summary>
        ''' <value>Bilan d'activité de mars</value>
        ''' <returns>Retourne le DureeActiviteCL de mars</returns>
        ReadOnly Property MarsCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Mars) Then Return Nothing
                Return _BilansCumul(NomMois.Mars)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'avril
        ''' </summary>
        ''' <value>Bilan d'activité d'avril</value>
        ''' <returns>Retourne le DureeActiviteCL d'avril</returns>
        ReadOnly Property AvrilCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Avril) Then Return Nothing
                Return _BilansCumul(NomMois.Avril)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de mai
        ''' </summary>
        ''' <value>Bilan d'activité de mai</value>
        ''' <returns>Retourne le DureeActiviteCL de mai</returns>
        ReadOnly Property MaiCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Mai) Then Return Nothing
                Return _BilansCumul(NomMois.Mai)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de juin
        ''' </summary>
        ''' <value>Bilan d'activité de juin</value>
        ''' <returns>Retourne le DureeActiviteCL de juin</returns>
        ReadOnly Property JuinCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Juin) Then Return Nothing
                Return _BilansCumul(NomMois.Juin)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de juillet
        ''' </summary>
        ''' <value>Bilan d'activité de juillet</value>
        ''' <returns>Retourne le DureeActiviteCL de juillet</returns>
        ReadOnly Property JuilletCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Juillet) Then Return Nothing
                Return _BilansCumul(NomMois.Juillet)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'août
        ''' </summary>
        ''' <value>Bilan d'activité d'août</value>
        ''' <returns>Retourne le DureeActiviteCL d'août</returns>
        ReadOnly Property AoutCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Aout) Then Return Nothing
                Return _BilansCumul(NomMois.Aout)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de septembre
        ''' </summary>
        ''' <value>Bilan d'activité de septembre</value>
        ''' <returns>Retourne le DureeActiviteCL de septembre</returns>
        ReadOnly Property SeptembreCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Septembre) Then Return Nothing
                Return _BilansCumul(NomMois.Septembre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'octobre
        ''' </summary>
        ''' <value>Bilan d'activité d'octobre</value>
        ''' <returns>Retourne le DureeActiviteCL d'octobre</returns>
        ReadOnly Property OctobreCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Octobre) Then Return Nothing
                Return _BilansCumul(NomMois.Octobre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de novembre
        ''' </summary>
        ''' <value>Bilan d'activité de novembre</value>
        ''' <returns>Retourne le DureeActiviteCL de novembre</returns>
        ReadOnly Property NovembreCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Novembre) Then Return Nothing
                Return _BilansCumul(NomMois.Novembre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de décembre
        ''' </summary>
        ''' <value>Bilan d'activité de décembre</value>
        ''' <returns>Retourne le DureeActiviteCL de décembre</returns>
        ReadOnly Property DecembreCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Decembre) Then Return Nothing
                Return _BilansCumul(NomMois.Decembre)
            End Get
        End Property

        ''' <summary>
        ''' Read from the NomMois.Annee entry, which holds the last running total, not from Total.
        ''' Total would add up the cumulative values again.
        ''' </summary>
        ReadOnly Property AnneeCumul As DureeActiviteCL
            Get
                If Not _BilansCumul.ContainsKey(NomMois.Annee) Then Return Nothing
                Return _BilansCumul(NomMois.Annee)
            End Get
        End Property

        ''' <summary>
        '''  obtient le DureeActiviteCL de janvier
        ''' </summary>
        ''' <value>Bilan d'activité de janvier</value>
        ''' <returns>Retourne le DureeActiviteCL de janvier</returns>
        ReadOnly Property JanvierSolde As DureeActiviteCL
            Get
                ' One entry exists for every month Recalcul processes, even with no declared time.
                ' In that case the balance is the negated expected time.
                If Not _BilansSolde.ContainsKey(NomMois.Janvier) Then Return Nothing
                Return _BilansSolde(NomMois.Janvier)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de février
        ''' </summary>
        ''' <value>Bilan d'activité de février</value>
        ''' <returns>Retourne le DureeActiviteCL de février</returns>
        ReadOnly Property FevrierSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Fevrier) Then Return Nothing
                Return _BilansSolde(NomMois.Fevrier)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de mars
        ''' </summary>
        ''' <value>Bilan d'activité de mars</value>
        ''' <returns>Retourne le DureeActiviteCL de mars</returns>
        ReadOnly Property MarsSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Mars) Then Return Nothing
                Return _BilansSolde(NomMois.Mars)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'avril
        ''' </summary>
        ''' <value>Bilan d'activité d'avril</value>
        ''' <returns>Retourne le DureeActiviteCL d'avril</returns>
        ReadOnly Property AvrilSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Avril) Then Return Nothing
                Return _BilansSolde(NomMois.Avril)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de mai
        ''' </summary>
        ''' <value>Bilan d'activité de mai</value>
        ''' <returns>Retourne le DureeActiviteCL de mai</returns>
        ReadOnly Property MaiSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Mai) Then Return Nothing
                Return _BilansSolde(NomMois.Mai)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de juin
        ''' </summary>
        ''' <value>Bilan d'activité de juin</value>
        ''' <returns>Retourne le DureeActiviteCL de juin</returns>
        ReadOnly Property JuinSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Juin) Then Return Nothing
                Return _BilansSolde(NomMois.Juin)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de juillet
        ''' </summary>
        ''' <value>Bilan d'activité de juillet</value>
        ''' <returns>Retourne le DureeActiviteCL de juillet</returns>
        ReadOnly Property JuilletSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Juillet) Then Return Nothing
                Return _BilansSolde(NomMois.Juillet)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'août
        ''' </summary>
        ''' <value>Bilan d'activité d'août</value>
        ''' <returns>Retourne le DureeActiviteCL d'août</returns>
        ReadOnly Property AoutSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Aout) Then Return Nothing
                Return _BilansSolde(NomMois.Aout)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de septembre
        ''' </summary>
        ''' <value>Bilan d'activité de septembre</value>
        ''' <returns>Retourne le DureeActiviteCL de septembre</returns>
        ReadOnly Property SeptembreSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Septembre) Then Return Nothing
                Return _BilansSolde(NomMois.Septembre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'octobre
        ''' </summary>
        ''' <value>Bilan d'activité d'octobre</value>
        ''' <returns>Retourne le DureeActiviteCL d'octobre</returns>
        ReadOnly Property OctobreSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Octobre) Then Return Nothing
                Return _BilansSolde(NomMois.Octobre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de novembre
        ''' </summary>
        ''' <value>Bilan d'activité de novembre</value>
        ''' <returns>Retourne le DureeActiviteCL de novembre</returns>
        ReadOnly Property NovembreSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Novembre) Then Return Nothing
                Return _BilansSolde(NomMois.Novembre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de décembre
        ''' </summary>
        ''' <value>Bilan d'activité de décembre</value>
        ''' <returns>Retourne le DureeActiviteCL de décembre</returns>
        ReadOnly Property DecembreSolde As DureeActiviteCL
            Get
                If Not _BilansSolde.ContainsKey(NomMois.Decembre) Then Return Nothing
                Return _BilansSolde(NomMois.Decembre)
            End Get
        End Property

        ''' <summary>
        ''' Equals the sum of the monthly balances, so it matches AnneeCumulSolde in value. It
        ''' returns zero rather than Nothing when they balance out.
        ''' </summary>
        ReadOnly Property AnneeSolde As DureeActiviteCL
            Get
                Return _BilansSolde.Total
            End Get
        End Property

        ''' <summary>
        '''  obtient le DureeActiviteCL de janvier
        ''' </summary>
        ''' <value>Bilan d'activité de janvier</value>
        ''' <returns>Retourne le DureeActiviteCL de janvier</returns>
        ReadOnly Property JanvierCumulSolde As DureeActiviteCL
            Get
                ' Returns Nothing when the running balance is exactly zero, even though the month
                ' was processed.
                If Not _BilansCumulSolde.ContainsKey(NomMois.Janvier) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Janvier)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de février
        ''' </summary>
        ''' <value>Bilan d'activité de février</value>
        ''' <returns>Retourne le DureeActiviteCL de février</returns>
        ReadOnly Property FevrierCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Fevrier) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Fevrier)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de mars
        ''' </summary>
        ''' <value>Bilan d'activité de mars</value>
        ''' <returns>Retourne le DureeActiviteCL de mars</returns>
        ReadOnly Property MarsCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Mars) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Mars)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'avril
        ''' </summary>
        ''' <value>Bilan d'activité d'avril</value>
        ''' <returns>Retourne le DureeActiviteCL d'avril</returns>
        ReadOnly Property AvrilCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Avril) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Avril)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de mai
        ''' </summary>
        ''' <value>Bilan d'activité de mai</value>
        ''' <returns>Retourne le DureeActiviteCL de mai</returns>
        ReadOnly Property MaiCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Mai) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Mai)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de juin
        ''' </summary>
        ''' <value>Bilan d'activité de juin</value>
        ''' <returns>Retourne le DureeActiviteCL de juin</returns>
        ReadOnly Property JuinCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Juin) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Juin)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de juillet
        ''' </summary>
        ''' <value>Bilan d'activité de juillet</value>
        ''' <returns>Retourne le DureeActiviteCL de juillet</returns>
        ReadOnly Property JuilletCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Juillet) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Juillet)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'août
        ''' </summary>
        ''' <value>Bilan d'activité d'août</value>
        ''' <returns>Retourne le DureeActiviteCL d'août</returns>
        ReadOnly Property AoutCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Aout) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Aout)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de septembre
        ''' </summary>
        ''' <value>Bilan d'activité de septembre</value>
        ''' <returns>Retourne le DureeActiviteCL de septembre</returns>
        ReadOnly Property SeptembreCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Septembre) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Septembre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL d'octobre
        ''' </summary>
        ''' <value>Bilan d'activité d'octobre</value>
        ''' <returns>Retourne le DureeActiviteCL d'octobre</returns>
        ReadOnly Property OctobreCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Octobre) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Octobre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de novembre
        ''' </summary>
        ''' <value>Bilan d'activité de novembre</value>
        ''' <returns>Retourne le DureeActiviteCL de novembre</returns>
        ReadOnly Property NovembreCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Novembre) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Novembre)
            End Get
        End Property

        ''' <summary>
        ''' obtient le DureeActiviteCL de décembre
        ''' </summary>
        ''' <value>Bilan d'activité de décembre</value>
        ''' <returns>Retourne le DureeActiviteCL de décembre</returns>
        ReadOnly Property DecembreCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Decembre) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Decembre)
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the yearly running balance is exactly zero.
        ''' </summary>
        ReadOnly Property AnneeCumulSolde As DureeActiviteCL
            Get
                If Not _BilansCumulSolde.ContainsKey(NomMois.Annee) Then Return Nothing
                Return _BilansCumulSolde(NomMois.Annee)
            End Get
        End Property
#End Region

#Region "Méthodes"
        ''' <summary>
        ''' Assigne tous les bilans mensuels d'activité de conseil laitier et recalcul la durée annuelle sur les bilans mensuelles de conseil laitier
        ''' </summary>
        Sub FillFromDatabase()
            ' Adds to whatever is already held. Existing months are combined, not replaced, so
            ' calling this twice counts the durations twice. A Nothing collection leaves the
            ' report unchanged.
            Dim bilans As BilanActiviteCLCollection = BilanActiviteCLCollection.Load(Me.Controleur, Me.Annee)
            If bilans IsNot Nothing Then
                _BLockRecalcul = True
                Try
                    For Each b As BilanActiviteCL In bilans
                        Me.Add(b)
                    Next
                Finally
                    _BLockRecalcul = False
                End Try
                ' A single recomputation after the whole batch, once the lock is released.
                Me.Recalcul()
            End If
        End Sub

        ''' <summary>
        ''' Assigne les bilans mensuels d'activité de conseil laitier et recalcul la durée annuelle sur les bilans mensuelles de conseil laitier
        ''' </summary>
        Sub Add(ByVal bilans As BilanActiviteCLCollection)
            ' An empty or Nothing collection changes nothing and triggers no recomputation.
            If bilans IsNot Nothing AndAlso bilans.Count <> 0 Then
                _BLockRecalcul = True
                Try
                    For Each bil As BilanActiviteCL In bilans
                        Me.Add(bil)
                    Next
                Finally
                    _BLockRecalcul = False
                End Try
                Me.Recalcul()
            End If
        End Sub

        ''' <summary>
        ''' Assigne un DureeActiviteCL mensuel à la collection "BilansDuree" et recalcul la durée annuelle sur les bilans mensuelles de conseil laitier
        ''' </summary>
        Sub Add(ByVal bilan As BilanActiviteCL)
            ' Sector and year must match this report. A mismatch throws and the bilan is not
            ' added.
            If bilan Is Nothing Then Throw New ArgumentNullException("bilan")
            If bilan.Secteur <> _Controleur Then Throw New InvalidOperationException("Le bilan d'activité CL à intégrer dans le ce bilan annuel ne correspond pas au même contrôleur.")
            If bilan.Annee <> _Annee Then Throw New InvalidOperationException("Le bilan d'activité CL à intégrer dans le ce bilan annuel ne correspond pas à la même année.")

            ' With _SansMoisCourant set, a bilan for the current month is ignored silently, and
            ' nothing is recalculated.
            If (Not _SansMoisCourant) OrElse bilan.Mois.Situation <> SituationTemporelle.Courant Then
                ' A second bilan for the same month adds its duration to the stored one instead of
                ' replacing it.
                If _BilansDuree.ContainsKey(bilan.NumeroMois) Then
                    _BilansDuree(bilan.NumeroMois).Add(bilan.DureeActivite)
                Else
                    _BilansDuree.Add(bilan.NumeroMois, bilan.DureeActivite)
                End If
                ' Does nothing while _BLockRecalcul is set by a batch load.
                Recalcul()
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the cumulative, balance and cumulative-balance dictionaries from _BilansDuree.
        ''' It loads the daily working time and the activity rate for each of the 12 months, so it
        ''' costs 24 lookups per call.
        ''' </summary>
        Sub Recalcul()
            If Not _BLockRecalcul Then
                ' New instances replace the old ones. A reference obtained before the call keeps
                ' the previous values.
                _BilansCumul = New BilanMensuelActiviteCLDictionnary
                _BilansSolde = New BilanMensuelActiviteCLDictionnary
                _BilansCumulSolde = New BilanMensuelActiviteCLDictionnary
                ' Both running totals start at zero and carry over from month to month.
                Dim activiteCumul As New DureeActiviteCL(0)
                Dim soldeCumul As New DureeActiviteCL(0)

                ' Months must run in ascending order, because each cumulative entry builds on the
                ' previous month.
                For m As Integer = 1 To 12
                    ' The month is identified by the report year and m. Its first day is the date
                    ' used for both reference lookups.
                    Dim leMois As New Mois(_Annee.AnneeNumber, m)
                    Dim tpsTravailJour As Integer = 0
                    Dim ltpsTravailJour As RefTpsTravailJour = RefTpsTravailJour.Load(leMois.PremierJour)
                    If ltpsTravailJour IsNot Nothing Then
                        ' Converts seconds to minutes with CInt, which rounds to the nearest
                        ' integer and sends ties to even. For example, 25200 s gives 420 and 27030
                        ' s gives 450. With no reference, the value stays 0, and the expected time
                        ' for the month becomes 0.
                        tpsTravailJour = CInt(ltpsTravailJour.TpsTravailJour.DureeTotaleSecondes / 60)
                    End If

                    'récupération de la dernière déclaration d'activité CL disponible pour le mois
                    'et calcul du temps d'activité
                    Dim dAcitivte As Belterex.TauxActiviteAgentCL = TauxActiviteAgentCL.LoadDateRech("E670", Me.Controleur, leMois.PremierJour)
                    ' No declaration for the month leaves the rate at 0.
                    Dim tauxActivite As Double = 0
                    If dAcitivte IsNot Nothing Then
                        tauxActivite = dAcitivte.TauxActivite
                    End If
                    ' A zero rate skips the month entirely. It gets no cumulative or balance
                    ' entry, and any time declared for it is left out of activiteCumul.
                    If tauxActivite <> 0 Then
                        Dim nbrJO As Integer = leMois.NombreJoursOuvres
                        ' Expected time = working days × daily minutes × rate. For example, 22 ×
                        ' 420 × 0.5 = 4620. CInt rounds the product and throws OverflowException
                        ' beyond the Integer range.
                        Dim mActivite As Integer = CInt(nbrJO * tpsTravailJour * tauxActivite)
                        Dim duree As New DureeActiviteCL(mActivite)

                        ' Future months are never counted. With _SansMoisCourant set, the current
                        ' month is excluded too, both from the totals and from the balance.
                        If leMois.Situation <> SituationTemporelle.Future Then
                            'récupération du bilan d'activité mensuel CL
                            If (Not _SansMoisCourant) OrElse leMois.Situation <> SituationTemporelle.Courant Then
                                Dim bilActiv As DureeActiviteCL = Nothing
                                ' A processed month without declared time still produces a
                                ' balance, but it leaves the running total unchanged.
                                If _BilansDuree.ContainsKey(leMois.NumeroMois) Then bilActiv = _BilansDuree(leMois.NumeroMois)

                                If bilActiv IsNot Nothing Then activiteCumul += bilActiv
                                ' The entry is only stored once the running total is positive, so
                                ' leading months without declared time have no cumulative entry.
                                If activiteCumul.DureeTotaleSecondes > 0 Then _BilansCumul.Add(leMois.NumeroMois, activiteCumul)

                                ' Balance = declared − expected. For example, 4000 declared
                                ' against 4620 expected gives −620. With nothing declared, the
                                ' balance is −4620.
                                Dim solde As DureeActiviteCL = If(bilActiv IsNot Nothing, bilActiv - duree, New DureeActiviteCL(0) - duree)
                                _BilansSolde.Add(leMois.NumeroMois, solde)

                                soldeCumul += solde
                                ' A running balance of exactly zero leaves the month without an
                                ' entry.
                                If soldeCumul.DureeTotaleSecondes <> 0 Then _BilansCumulSolde.Add(leMois.NumeroMois, soldeCumul)
                            End If
                        End If
                    End If
                Next
                ' The year entries are written after the loop and hold the final running values.
                ' The same zero rules as the monthly entries apply.
                If activiteCumul.DureeTotaleSecondes > 0 Then _BilansCumul.Add(NomMois.Annee, activiteCumul)
                If soldeCumul.DureeTotaleSecondes <> 0 Then _BilansCumulSolde.Add(NomMois.Annee, soldeCumul)
            End If
        End Sub
#End Region

#Region "Operateurs"
        ''' <summary>
        ''' Ajoute un bilan mensuel de conseil laitier à la collection des bilans mensuels de la classe
        ''' </summary>
        Public Shared Operator +(ByVal bilAn As BilanAnnuelActiviteCL, ByVal bil As BilanActiviteCL) As BilanAnnuelActiviteCL

            ' Changes the left operand in place and returns the same instance, so "a + b" alters a
            ' even without being assigned. A Nothing report gives Nothing, and a Nothing bilan
            ' leaves the report unchanged.
            If bilAn Is Nothing Then Return Nothing
            If bil Is Nothing Then Return bilAn

            bilAn.Add(bil)
            Return bilAn
        End Operator
        ''' <summary>
        ''' Ajoute une collection de bilan mensuels de conseil laitier à la collection des bilans mensuels de la classe
        ''' </summary>
        Public Shared Operator +(ByVal bilAn As BilanAnnuelActiviteCL, ByVal bilans As BilanActiviteCLCollection) As BilanAnnuelActiviteCL

            ' Same in-place behaviour as the single-bilan operator. An empty or Nothing collection
            ' returns the report untouched.
            If bilAn Is Nothing Then Return Nothing
            If bilans Is Nothing OrElse bilans.Count = 0 Then Return bilAn

            bilAn.Add(bilans)
            Return bilAn
        End Operator
#End Region

#Region "Methodes de Chargement"
        ''' <summary>
        ''' Charge une nouvelle entité métier "BilanAnnuelActiviteCL"
        ''' </summary>
        ''' <param name="controleur">Controleur associé à l'activité</param>
        Public Shared Function Load(ByVal controleur As Belterex.Secteur, ByVal an As Annee, sansMoisCourant As Boolean) As BilanAnnuelActiviteCL
            ' Both arguments are required. The result can be Nothing, see InternalLoad.
            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Return InternalLoad(controleur, an, sansMoisCourant, Nothing)
        End Function

        ''' <summary>
        ''' Charge une nouvelle entité métier "BilanAnnuelActiviteCL"
        ''' </summary>
        ''' <param name="controleur">Controleur associé à l'activité</param>
        Public Shared Function Load(ByVal controleur As Belterex.Secteur, ByVal an As Annee, sansMoisCourant As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanAnnuelActiviteCL
            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Return InternalLoad(controleur, an, sansMoisCourant, handler)
        End Function

        ''' <summary>
        ''' Returns Nothing only when the collection load itself returns Nothing. An empty
        ''' collection gives an empty report on which Recalcul never ran, so all cumulative and
        ''' balance properties return Nothing.
        ''' </summary>
        Private Shared Function InternalLoad(ByVal controleur As Belterex.Secteur, ByVal an As Annee, sansMoisCourant As Boolean, _
         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanAnnuelActiviteCL

            ' The handler is passed on to the collection load.
            Dim bilans = BilanActiviteCLCollection.Load(controleur, an, handler)
            If bilans Is Nothing Then Return Nothing
            If bilans.Count = 0 Then Return New BilanAnnuelActiviteCL(controleur, an, sansMoisCourant)

            Dim bilAn As New BilanAnnuelActiviteCL(controleur, an, sansMoisCourant)
            ' No lock is set here, so every Add recomputes the whole year. A bilan for another
            ' sector or year throws, and the partly built report is lost.
            For Each b As BilanActiviteCL In bilans
                bilAn.Add(b)
            Next
            Return bilAn
        End Function
#End Region
    End Class
End Namespace
