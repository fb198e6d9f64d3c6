#Region "Imports"

Imports System.Runtime.Serialization

Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer.SerializationExtensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.DataTransferObject
Imports GallaTor.Xml

#End Region

Namespace Lordaren.InterServices.Objets

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Type d'identifiant (numéro) de tiers
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <Serializable()> _
    Public Class IdentifiantTiers
        Inherits SerializableObject
        Implements ICopyable(Of IdentifiantTiers)
        Implements IComparable(Of IdentifiantTiers)

#Region "Constructeurs / Sérialisations"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="numeroTiers">Numéro d'identifiant de tiers à copier</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Sub New(ByVal numeroTiers As IdentifiantTiers)
            MyBase.New()
            If numeroTiers Is Nothing Then
                Throw New ArgumentNullException("numeroTiers")
            End If
            ' The source header is passed explicitly so a non-default header survives the copy.
            ' Numero is passed rather than NumeroSansEntete. For a company, "E123456789" goes in,
            ' and Init strips the default "E" back to "123456789".
            Init(numeroTiers.EnteteNumero, numeroTiers.Numero, numeroTiers.TypeTiers, numeroTiers.NumeroDetenteur)
            ' This must stay after Init, because Init sets the activity date back to Date.MinValue
            ' and would overwrite the copied date.
            _DtDebutActivite = numeroTiers.DateDebutActivite
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="type">Type de tiers</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Sub New(ByVal type As TypeTiersEnum)
            MyBase.New()
            ' This builds an empty identifier of the given type, with the type's default header;
            ' IsEmpty is True for it.
            Init(String.Empty, String.Empty, type, String.Empty)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="numeroTiers">Numéro de tiers</param>
        ''' <param name="type">Type de tiers</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Sub New(ByVal numeroTiers As String, ByVal type As TypeTiersEnum)
            MyBase.New()
            ' The holder number is left empty.
            Init(String.Empty, numeroTiers, type, String.Empty)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="numeroTiers">Numéro de tiers</param>
        ''' <param name="type">Type de tiers</param>
        ''' <param name="numeroDetenteur">Numéro de détenteur</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Sub New(ByVal numeroTiers As String, ByVal type As TypeTiersEnum, ByVal numeroDetenteur As String)
            MyBase.New()
            ' The holder number is trimmed, and Nothing becomes an empty string.
            Init(String.Empty, numeroTiers, type, numeroDetenteur)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="enteteNum">Entete du numéro</param>
        ''' <param name="numeroTiers">Numéro de tiers</param>
        ''' <param name="type">Type de tiers</param>
        ''' <param name="numeroDetenteur">Numéro de détenteur</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Sub New(ByVal enteteNum As String, ByVal numeroTiers As String, ByVal type As TypeTiersEnum, ByVal numeroDetenteur As String)
            MyBase.New()
            ' This is the only constructor that takes a non-default header. Init still strips the
            ' type's default header from numeroTiers first.
            Init(enteteNum, numeroTiers, type, numeroDetenteur)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Initialisation des valeurs
        ''' </summary>
        ''' <param name="enteteNum">Entete du numéro</param>
        ''' <param name="numeroTiers">Numéro de tiers</param>
        ''' <param name="type">Type de tiers</param>
        ''' <param name="numeroDetenteur">Numéro de détenteur</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Private Sub Init(ByVal enteteNum As String, ByVal numeroTiers As String, ByVal type As TypeTiersEnum, ByVal numeroDetenteur As String)
            ' Order matters here. The header defaults from the type, that default is stripped from
            ' the number, and only afterwards does a supplied enteteNum replace it. The stripping
            ' is therefore always done with the default header, never with enteteNum. Example:
            ' type Cheptel and number " fr40123456 " is trimmed to "fr40123456"; "FR" matches
            ' ignoring case and is removed, giving "40123456". A number that equals the header
            ' becomes empty. Init also resets the activity date to Date.MinValue.
            _Type = type
            ' Initialisation entete par défaut
            _Numero = String.Empty
            _NumeroDetenteur = String.Empty
            _EnteteNumero = GiveEnteteDefaut(type)
            ' Numéro de tiers
            If Not String.IsNullOrEmpty(numeroTiers) Then _
                _Numero = numeroTiers.Trim()
            ' Si le numéro de tiers commence par l'entete => retrait entete
            If Not String.IsNullOrEmpty(_Numero) And _
                (Not String.IsNullOrEmpty(_EnteteNumero)) AndAlso _
                _Numero.StartsWith(_EnteteNumero, System.StringComparison.OrdinalIgnoreCase) Then
                _Numero = _Numero.Substring(_EnteteNumero.Length)
            End If
            ' Numéro de tiers détenteur
            If Not String.IsNullOrEmpty(numeroDetenteur) Then _
                _NumeroDetenteur = numeroDetenteur.Trim()
            ' Entete de numéro si fourni
            If Not String.IsNullOrEmpty(enteteNum) Then _
                _EnteteNumero = enteteNum
            ' Pas de date de début spécifiée
            _DtDebutActivite = Date.MinValue
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Sérialisation de l'objet, constructeur requis
        ''' </summary>
        ''' <param name="info">Objet <see cref="SerializationInfo"/></param>
        ''' <param name="context">Objet <see cref="StreamingContext"/></param>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The class fields are restored by InternalDeserializeOwnedData, not from info.
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Propriétés / Méthodes surchargées"

        Private _Numero As String
        Private _Type As TypeTiersEnum
        Private _NumeroDetenteur As String
        Private _DtDebutActivite As Date
        Private _EnteteNumero As String

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoi le HashCode de l'objet
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function GetHashCode() As Integer
            ' The hash comes from the same string that Equals compares, so equal identifiers
            ' always share a hash code.
            Return Me.InternalUniqueStringValue.GetHashCode()
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chaine permettant le calcul du hashcode de l'objet
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected ReadOnly Property InternalUniqueStringValue() As String
            Get
                ' The key is built from Numero, the type and the holder number. Numero carries the
                ' header only for companies, so for herds the header is ignored. A FR herd and a
                ' herd with another header but the same digits therefore give the same key. The
                ' activity date is never part of it.
                Return "{0}{1}{2}".ToFormatInvariant(Numero, _Type, _NumeroDetenteur)
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoie True si les objets sont considérés égaux
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then Return False
            ' The runtime types must match exactly, so a subclass instance is never equal to a
            ' base instance with the same values. It also means the TryCast below cannot yield
            ' Nothing.
            If Not obj.GetType() Is Me.GetType() Then _
                Return False

            Dim ID As IdentifiantTiers = TryCast(obj, IdentifiantTiers)

            Return InternalUniqueStringValue = ID.InternalUniqueStringValue
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Identifiant sous forme de string (pour affichage)
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function ToString() As String
            Return EnteteNumero.Trim & Numero.Trim()
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Sérialisation de l'objet
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' No class field is added to info here; the fields are written by
            ' InternalSerializeOwnedData.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Ecriture des champs spécifiques de l'objet dans le <see cref="SerializationWriter"/>
        ''' dans le cadre de la sérialisation binaire optimisée
        ''' </summary>
        ''' <param name="writer">L'objet <see cref="SerializationWriter"/> à utiliser dans le
        ''' cadre de la sériailisation</param>
        ''' <param name="context">Le contexte de la sérialisation</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            ' Appel à la classe de base
            MyBase.InternalSerializeOwnedData(writer, context)
            ' Propriétés de la classe
            writer.WriteOptimized(_Numero)
            ' The type is stored as its Int32 value, so renumbering TypeTiersEnum members changes
            ' how existing streams are read back.
            writer.WriteOptimized(CInt(_Type))
            writer.WriteOptimized(_NumeroDetenteur)
            writer.WriteOptimized(_DtDebutActivite)
            writer.WriteOptimized(_EnteteNumero)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Lecture des champs spécifiques de l'objet à partir du <see cref="SerializationReader"/>
        ''' dans le cadre de la désérialisation binaire optimisée
        ''' </summary>
        ''' <param name="reader">L'objet <see cref="SerializationReader"/> à utiliser dans le
        ''' cadre de la désériailisation</param>
        ''' <param name="context">Le contexte de la désérialisation</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' Appel à la classe de base
            MyBase.InternalDeserializeOwnedData(reader, context)
            ' Propriétés de la classe
            With reader
                ' The reads must follow the write order: number, type as Int32, holder number,
                ' activity date, header.
                _Numero = .ReadOptimizedString()
                _Type = CType(.ReadOptimizedInt32(), TypeTiersEnum)
                _NumeroDetenteur = .ReadOptimizedString()
                _DtDebutActivite = .ReadOptimizedDateTime()
                _EnteteNumero = .ReadOptimizedString()
            End With
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Copie de cet objet
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Function Copy() As IdentifiantTiers Implements ICopyable(Of IdentifiantTiers).Copy
            Return New IdentifiantTiers(Me)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Compare deux <see cref="IdentifiantTiers"/>
        ''' </summary>
        ''' <param name="other">L'<see cref="IdentifiantTiers"/> à comparer à celui-ci</param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Function CompareTo(ByVal other As IdentifiantTiers) As Integer Implements System.IComparable(Of IdentifiantTiers).CompareTo
            ' Nothing sorts before every instance. The keys are compared in this order: type,
            ' number (ordinal, ignoring case), holder number, activity date. Unlike Equals and the
            ' hash, the activity date takes part in ordering, so two equal identifiers can still
            ' compare as non-zero.
            If other Is Nothing Then Return 1
            If TypeTiers <> other.TypeTiers Then Return TypeTiers.CompareTo(other.TypeTiers)
            If String.Compare(Numero, other.Numero, StringComparison.OrdinalIgnoreCase) <> 0 Then Return String.Compare(Numero, other.Numero, StringComparison.OrdinalIgnoreCase)
            If String.Compare(NumeroDetenteur, other.NumeroDetenteur, StringComparison.OrdinalIgnoreCase) <> 0 Then Return String.Compare(NumeroDetenteur, other.NumeroDetenteur, StringComparison.OrdinalIgnoreCase)
            If DateDebutActivite <> other.DateDebutActivite Then Return DateDebutActivite.CompareTo(other.DateDebutActivite)
            Return 0
        End Function

#End Region

#Region "Propriétés"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Entete du numéro de tiers
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected ReadOnly Property EnteteNumero() As String
            Get
                Return _EnteteNumero
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Numéro du Tiers (sans son éventuelle entête)
        ''' </summary>
        ''' <value></value>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property NumeroSansEntete() As String
            Get
                Return _Numero
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Numéro du Tiers (avec éventuelle entête à rajouter)
        ''' </summary>
        ''' <value></value>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property Numero() As String
            Get
                Select Case _Type
                    ' Only companies return their header inside Numero. Header "E" with number
                    ' "123456789" gives "E123456789". Every other type returns the bare number and
                    ' keeps the header separately.
                    Case TypeTiersEnum.EntrepriseBellemex : Return _EnteteNumero.Trim & _Numero
                    Case TypeTiersEnum.None : Return _Numero
                    Case TypeTiersEnum.Cheptel : Return _Numero
                    Case TypeTiersEnum.CheptelOSVosgienne : Return _Numero
                    Case Else : Return _Numero
                End Select
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Numéro du Tiers utilisable dans une requête en base de données
        ''' (avec éventuelle entête à rajouter)
        ''' </summary>
        ''' <value></value>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property DBQueryNumber() As String
            Get
                Select Case _Type
                    ' This gives the same value as Numero for every type.
                    Case TypeTiersEnum.EntrepriseBellemex : Return _EnteteNumero.Trim & _Numero
                    Case TypeTiersEnum.None : Return _Numero
                    Case TypeTiersEnum.Cheptel : Return _Numero
                    Case TypeTiersEnum.CheptelOSVosgienne : Return _Numero
                    Case Else : Return _Numero
                End Select
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Type de tiers
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property TypeTiers() As TypeTiersEnum
            Get
                Return _Type
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Numéro de détenteur
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property NumeroDetenteur() As String
            Get
                Return _NumeroDetenteur
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Date de début d'activité de l'entité
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property DateDebutActivite() As Date
            Get
                Return _DtDebutActivite
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Identifiant unique de cet identifiant pour des besoins de cache dictionnaire
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property UniqueId() As String
            Get
                ' The type is not part of UniqueId. The date uses the current culture's short date
                ' format, and an unset activity date shows as the short date of Date.MinValue.
                Return "{0}[{1}]-({2})".ToFormatInvariant(Numero, _NumeroDetenteur, _DtDebutActivite.ToShortDateString())
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Identifiant global (type et numéro) de cet identifiant
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property GlobalId() As String
            Get
                ' GlobalId uses Numero, so for companies it includes the "E" header.
                Return "{0}-{1}".ToFormatInvariant(_Type, Numero)
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoie True si l'identifiant est vide
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                ' Type None always counts as empty, whatever number it holds.
                If _Type = TypeTiersEnum.None Then Return True
                If String.IsNullOrEmpty(_Numero) Then Return True
                Return False
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoie True si l'identifiant technique de tiers est valide
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property IsValid() As Boolean
            Get
                ' Si vide => non valide
                If Me.IsEmpty Then Return False

                ' IsEmpty has already rejected type None and an empty number, so each case below
                ' only adds the rules specific to its type.
                Select Case _Type
                    Case TypeTiersEnum.EntrepriseBellemex
                        ' Le numéro entreprise est un nombre
                        Dim nombre As Long
                        ' A company number must parse as a Long. The header must be exactly "E"
                        ' (case-sensitive), the value must be non-zero, and the trimmed number
                        ' must be 9 characters long. "000000001" passes, "000000000" fails on
                        ' zero, and "12345678" fails on length.
                        If Not Long.TryParse(_Numero, nombre) Then
                            ' Pas un nombre => KO
                            Return False
                        End If
                        ' Les entreprises commencent par E
                        If _EnteteNumero <> "E" Or _
                            String.IsNullOrEmpty(_Numero) Or _
                            nombre = 0 Or _
                            _Numero.Trim.Length <> 9 Then Return False
                    Case TypeTiersEnum.None
                        If String.IsNullOrEmpty(_Numero) Then Return False
                    Case TypeTiersEnum.Cheptel, TypeTiersEnum.CheptelOSVosgienne
                        ' Le numéro cheptel est un nombre
                        Dim nombre As Long
                        ' A herd number must parse as a Long. With the header exactly "FR" it must
                        ' also be 8 characters long, so "40123456" passes and "4012345" fails.
                        ' With any other header, being a number is enough.
                        If Not Long.TryParse(_Numero, nombre) Then
                            ' Pas un nombre => KO
                            Return False
                        End If
                        ' Les cheptels français commencent par FR
                        If _EnteteNumero = "FR" Then
                            ' Ne doit pas être vide et avoir une longueur de 8
                            If String.IsNullOrEmpty(_Numero) Then Return False
                            If _Numero.Length <> 8 Then Return False
                        Else
                            ' Pas d'autre règle dans ce cas
                            If String.IsNullOrEmpty(_Numero) Then Return False
                        End If
                    ' Types without a specific rule only need a non-empty number.
                    Case Else
                        If String.IsNullOrEmpty(_Numero) Then Return False
                End Select

                Return True
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoie l'identifiant téchnique formaté pour un affichage
        ''' </summary>
        ''' <value></value>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property IdentifiantTiersFormatted() As String
            Get
                ' Si l'identifiant n'est pas valide => message d'identifiant non valide
                If Me.IsValid = False Then
                    ' An invalid identifier shows this fixed marker instead of its raw number.
                    Return "# NON VALIDE #"
                End If

                ' A valid FR herd number is printed with the pattern "00 000 000" after its
                ' header, so "01234567" is shown as "FR 01 234 567". The header and type tests are
                ' case-sensitive and apply to both herd types.
                If _EnteteNumero = "FR" And (_Type = TypeTiersEnum.Cheptel Or _Type = TypeTiersEnum.CheptelOSVosgienne) Then
                    Dim num As Integer
                    If Integer.TryParse(_Numero, num) Then
                        Return "{0} {1}".ToFormatInvariant(_EnteteNumero, num.ToCustomString("00 000 000").Trim())
                    Else
                        Return "{0} {1}".ToFormatInvariant(_EnteteNumero, _Numero.Substring(2).Trim())
                    End If
                ElseIf _EnteteNumero = "E" And _Type = TypeTiersEnum.EntrepriseBellemex Then
                    ' A company is shown as the header and number with no separator, for example
                    ' "E123456789".
                    Return _EnteteNumero & _Numero.Trim()
                Else
                    ' All other types are shown as the number alone, without any header.
                    Return _Numero.Trim()
                End If
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoie le numéro de l'identifiant formaté de façon insécable pour affichage
        ''' </summary>
        ''' <value></value>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property IdentifiantTiersFormattedInsecable() As String
            Get
                Dim tmp As String = Me.IdentifiantTiersFormatted
                ' Nothing or blank text is returned unchanged, with no replacement attempted.
                If String.IsNullOrWhiteSpace(tmp) Then Return tmp

                ' Character 160 is the non-breaking space, so a formatted number such as "FR 01
                ' 234 567" is never split across lines.
                Return tmp.Replace(" ", Char.ConvertFromUtf32(160))
            End Get
        End Property

#End Region

#Region "Publiques"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Précise que cet objet correspond à un tiers commençant à la date fournie en
        ''' paramètre
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Friend Sub SetDateDebutActivite(ByVal dt As Date)
            ' The activity date is not part of Equals or the hash, but it does affect CompareTo
            ' and UniqueId.
            _DtDebutActivite = dt
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Remet à zéro l'objet
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Sub Clear()
            ' Type, header and activity date are kept, and IsEmpty is True afterwards.
            _Numero = String.Empty
            _NumeroDetenteur = String.Empty
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoie le numéro de département d'un numéro de Cheptel. Renvoie zéro si pas
        ''' un numéro de cheptel.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Function ToDepartement() As GallaTor.Objets.References.Departement
            ' Only the exact type Cheptel is mapped; CheptelOSVosgienne and all other types return
            ' 0. The test reads as (_Type = Cheptel) = False.
            If _Type = TypeTiersEnum.Cheptel = False Then Return References.Departement.Aucun

            If String.IsNullOrEmpty(_Numero) Then Return References.Departement.Aucun

            ' Suppression des espaces
            Dim copyNum As String = _Numero.Trim()

            ' Only an 8-character number is mapped, and its first two characters are the
            ' department. "40123456" gives 40. A value above 95 gives 0, so "97123456" gives 0. A
            ' non-numeric prefix such as "2A123456" also gives 0.
            If copyNum.Length = 8 Then
                Dim num As Integer
                If Not Integer.TryParse(copyNum.Substring(0, 2), num) Then Return References.Departement.Aucun
                Return CType(If(num <= 95, num, 0), References.Departement)
            Else
                Return References.Departement.Aucun
            End If
        End Function

#End Region

#Region "Opérateurs surchargés"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Test d'égalité entre deux <see cref="IdentifiantTiers"/>
        ''' </summary>
        ''' <param name="an1">Première <see cref="IdentifiantTiers"/></param>
        ''' <param name="an2">Seconde <see cref="IdentifiantTiers"/></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Operator =(ByVal an1 As IdentifiantTiers, ByVal an2 As IdentifiantTiers) As Boolean
            ' Two Nothing operands are equal; if only one is Nothing, = is False and <> is True.
            ' Otherwise Equals decides, so the rules on type, number and holder apply.
            If an1 Is Nothing Then Return an2 Is Nothing
            If an2 Is Nothing Then Return False

            Return Object.Equals(an1, an2)
        End Operator

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Test de différence entre deux <see cref="IdentifiantTiers"/>
        ''' </summary>
        ''' <param name="an1">Première <see cref="IdentifiantTiers"/></param>
        ''' <param name="an2">Seconde <see cref="IdentifiantTiers"/></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Operator <>(ByVal an1 As IdentifiantTiers, ByVal an2 As IdentifiantTiers) As Boolean
            If an1 Is Nothing Then Return an2 IsNot Nothing
            If an2 Is Nothing Then Return True

            Return Not Object.Equals(an1, an2)
        End Operator

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Test d'infériorité stricte entre <see cref="IdentifiantTiers"/>
        ''' </summary>
        ''' <param name="an1">Première <see cref="IdentifiantTiers"/></param>
        ''' <param name="an2">Seconde <see cref="IdentifiantTiers"/></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Operator <(ByVal an1 As IdentifiantTiers, ByVal an2 As IdentifiantTiers) As Boolean
            ' The ordering operators treat Nothing as the smallest value, in line with CompareTo
            ' returning 1 for a Nothing argument. Nothing < x is True when x is not Nothing, and
            ' Nothing < Nothing is False.
            If an1 IsNot Nothing Then Return an1.CompareTo(an2) < 0
            If an2 IsNot Nothing Then Return True
            Return False
        End Operator

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Test d'infériorité large entre <see cref="IdentifiantTiers"/>
        ''' </summary>
        ''' <param name="an1">Première <see cref="IdentifiantTiers"/></param>
        ''' <param name="an2">Seconde <see cref="IdentifiantTiers"/></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Operator <=(ByVal an1 As IdentifiantTiers, ByVal an2 As IdentifiantTiers) As Boolean
            ' Nothing <= anything is True, including Nothing <= Nothing.
            If an1 Is Nothing Then Return True
            Return Not an1.CompareTo(an2) > 0
        End Operator

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Test de supériorité stricte entre <see cref="IdentifiantTiers"/>
        ''' </summary>
        ''' <param name="an1">Première <see cref="IdentifiantTiers"/></param>
        ''' <param name="an2">Seconde <see cref="IdentifiantTiers"/></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Operator >(ByVal an1 As IdentifiantTiers, ByVal an2 As IdentifiantTiers) As Boolean
            ' Nothing > anything is always False.
            If an1 Is Nothing Then Return False
            Return an1.CompareTo(an2) > 0
        End Operator

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Test de supériorité large entre <see cref="IdentifiantTiers"/>
        ''' </summary>
        ''' <param name="an1">Première <see cref="IdentifiantTiers"/></param>
        ''' <param name="an2">Seconde <see cref="IdentifiantTiers"/></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Operator >=(ByVal an1 As IdentifiantTiers, ByVal an2 As IdentifiantTiers) As Boolean
            ' Nothing >= Nothing is True, and Nothing >= x is False for any instance x.
            If an1 IsNot Nothing Then Return an1.CompareTo(an2) >= 0
            If an2 IsNot Nothing Then Return False
            Return True
        End Operator

#End Region

#Region "Statiques"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Entête de numéro par défaut pour un type de tier
        ''' </summary>
        ''' <param name="ty"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Function GiveEnteteDefaut(ByVal ty As TypeTiersEnum) As String
            ' Init uses this header both as the default header and as the prefix to strip from
            ' incoming numbers. IsValid and IdentifiantTiersFormatted compare against "FR" and "E"
            ' case-sensitively.
            Select Case ty
                Case TypeTiersEnum.Cheptel, TypeTiersEnum.CheptelOSVosgienne : Return "FR"
                Case TypeTiersEnum.EntrepriseBellemex : Return "E"
                Case TypeTiersEnum.None : Return String.Empty
                Case Else : Return String.Empty
            End Select
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Longueur de numéro par défaut pour un type de tier
        ''' </summary>
        ''' <param name="ty"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Function GiveLongueurNumeroDefaut(ByVal ty As TypeTiersEnum) As Integer
            ' 8 and 9 are the lengths IsValid enforces for FR herds and for companies. The 16
            ' returned for other types is not checked by IsValid.
            Select Case ty
                Case TypeTiersEnum.Cheptel, TypeTiersEnum.CheptelOSVosgienne : Return 8
                Case TypeTiersEnum.EntrepriseBellemex : Return 9
                Case TypeTiersEnum.None : Return 16
                Case Else : Return 16
            End Select
        End Function

#End Region

    End Class

End Namespace
