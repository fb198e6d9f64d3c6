' Represents one movement of documents, either added or removed, as an updatable data entity.
' FillEntityFromDataRow reads a stored row into private fields. It turns the signed document count
' into a direction (_Sens) plus an absolute count, and it resolves the operation code through a
' specialised dictionary. The tiers record is fetched lazily by LoadTiers and cached in _Tiers,
' with _LoadedTiers acting as the cache flag. Changing NumeroTiers or refilling from a row resets
' that flag. Every setter notifies only when the value actually differs, and it names each derived
' property (labels, validity flags) alongside the changed one so bound views refresh together.
Option Explicit On
Option Strict On
Option Infer On

Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets

Namespace Objets

    ''' <summary>
    ''' Mouvement (ajout ou retrait) de documents dans un carnet de tickets
    ''' </summary>
    Public MustInherit Class BaseMvtDocCirc
        Inherits UpdatableDataEntity

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            ' The dictionary is built here for entities created empty, because the code-based
            ' setters look up values in it. The row-based constructor leaves this to
            ' FillEntityFromDataRow, which builds its own instance.
            _LoadedTiers = False
            _DicTypeOperation = DictionarySpecialized.TypeOperationDocCircDictionary.NewInstance
        End Sub

        ''' <summary>
        ''' Constructeur à partir d'un enregistrement
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Remplir l'entité à partir d'un enregistrement
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' The dictionary is rebuilt here so the lookup does not depend on which constructor
            ' ran. The stored operation code in the TypeOperation column is used directly as the
            ' key.
            _DicTypeOperation = DictionarySpecialized.TypeOperationDocCircDictionary.NewInstance
            Me._TypeOperation = _DicTypeOperation.Item(dRow("TypeOperation").ToString)

            ' Or evaluates both IsNull checks. A tiers identifier is built only when both the type
            ' and the number columns hold values. If either is null, NumeroTiers is Nothing.
            If dRow.IsNull("TypeTiers") Or dRow.IsNull("NumeroTiers") Then
                _NumTiers = Nothing
            Else
                ' The TypeTiers column holds the integer value of TypeTiersEnum, while the number
                ' is kept as text.
                _NumTiers = New IdentifiantTiers(dRow("NumeroTiers").ToString, CType(CInt(dRow("TypeTiers")), TypeTiersEnum))
            End If

            _DateOperation = CDate(dRow("DtOperation"))
            ' The stored count is signed, and its sign chooses the direction. For example, -12
            ' gives Retirer with _NbDocuments = 12, and 0 gives Ajouter with 0.
            Dim nbDoc As Decimal = CDec(dRow("NbDocuments"))
            If nbDoc < 0D Then
                _Sens = SensMvtDocCirc.Retirer
            Else
                _Sens = SensMvtDocCirc.Ajouter
            End If
            _NbDocuments = Math.Abs(nbDoc)

            ' A null comment is exposed as an empty string rather than Nothing.
            _Commentaire = If(Not dRow.IsNull("Commentaire"), dRow("Commentaire").ToString, String.Empty)

            ' The tiers is not fetched while reading the row. The first read of a tiers-dependent
            ' property triggers the load.
            _LoadedTiers = False
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Identifiant unique Interne
        ''' </summary>
        Public ReadOnly Property UniqueId() As Integer
            Get
                ' The database primary key of the row, converted to Integer.
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Type d'opération
        ''' </summary>
        Public Property CodeTypeOperation() As String
            Get
                Return If(_TypeOperation Is Nothing, String.Empty, _TypeOperation.ValRef)
            End Get
            Set(ByVal value As String)
                ' An empty code, or one the dictionary does not contain, clears the operation type
                ' instead of raising an error.
                Dim newTypeOperation As RefFacturationDivers = Nothing
                If String.IsNullOrEmpty(value) = False Then
                    If _DicTypeOperation.ContainsKey(value) Then
                        newTypeOperation = _DicTypeOperation.Item(value)
                    End If
                End If

                If Not Object.Equals(_TypeOperation, newTypeOperation) Then
                    ' All three names depend on _TypeOperation, so they are notified together.
                    OnPropertyChanging("CodeTypeOperation", "TypeOperation", "LibelleTypeOperation")
                    Me._TypeOperation = newTypeOperation
                    OnPropertyChanged("CodeTypeOperation", "TypeOperation", "LibelleTypeOperation")
                End If
            End Set
        End Property
        Public Property TypeOperation() As RefFacturationDivers
            Get
                Return (Me._TypeOperation)
            End Get
            Set(ByVal value As RefFacturationDivers)
                ' Only references present among the dictionary values can be stored. Any other
                ' non-null reference is replaced by Nothing, which clears the type.
                If value Is Nothing = False Then
                    If _DicTypeOperation.ContainsValue(value) = False Then
                        value = Nothing
                    End If
                End If

                If Not Object.Equals(_TypeOperation, value) Then
                    OnPropertyChanging("CodeTypeOperation", "TypeOperation", "LibelleTypeOperation")
                    Me._TypeOperation = value
                    OnPropertyChanged("CodeTypeOperation", "TypeOperation", "LibelleTypeOperation")
                End If
            End Set
        End Property
        Private _TypeOperation As RefFacturationDivers
        Public ReadOnly Property LibelleTypeOperation() As String
            Get
                If _TypeOperation Is Nothing Then
                    Return String.Empty
                Else
                    Return _TypeOperation.LibRef
                End If
            End Get
        End Property
        ''' <summary>
        ''' Lookup of the allowed operation types by code, used by both CodeTypeOperation and
        ''' TypeOperation.
        ''' </summary>
        Private _DicTypeOperation As DictionarySpecialized.TypeOperationDocCircDictionary

        ''' <summary>
        ''' Tiers
        ''' </summary>
        Public Property NumeroTiers() As IdentifiantTiers
            Get
                Return Me._NumTiers
            End Get
            Set(ByVal value As IdentifiantTiers)
                If Not Object.Equals(_NumTiers, value) Then
                    OnPropertyChanging("NumeroTiers", "TiersIsValid", "NumeroTiersIsValid", "FormattedNumeroTiers", "DenominationTiers", "CommuneTiers", "NomCommuneTiers")
                    Me._NumTiers = value
                    ' A new identifier invalidates the cached tiers. A valid identifier is loaded
                    ' immediately so the notified properties read fresh data, while a Nothing or
                    ' invalid identifier just clears the cache.
                    _LoadedTiers = False
                    If _NumTiers IsNot Nothing AndAlso _NumTiers.IsValid Then
                        LoadTiers()
                    Else
                        _Tiers = Nothing
                    End If
                    OnPropertyChanged("NumeroTiers", "TiersIsValid", "NumeroTiersIsValid", "FormattedNumeroTiers", "DenominationTiers", "CommuneTiers", "NomCommuneTiers")
                End If
            End Set
        End Property
        Private _NumTiers As IdentifiantTiers
        ''' <summary>
        ''' True once LoadTiers has run for the current _NumTiers. A cached Nothing result is reused
        ''' as well, so a tiers that cannot be found is not looked up again until the identifier
        ''' changes or the row is refilled.
        ''' </summary>
        Private _LoadedTiers As Boolean
        Public ReadOnly Property NumeroTiersIsValid() As Boolean
            Get
                Return _NumTiers IsNot Nothing AndAlso _NumTiers.IsValid
            End Get
        End Property
        Public ReadOnly Property TiersIsValid() As Boolean
            Get
                ' Does not call LoadTiers, so it reports only what is already cached in _Tiers.
                Return Me._Tiers IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property FormattedNumeroTiers() As String
            Get
                If _NumTiers Is Nothing OrElse _NumTiers.IsValid = False Then
                    Return String.Empty
                Else
                    Return _NumTiers.IdentifiantTiersFormatted
                End If
            End Get
        End Property
        Public ReadOnly Property DenominationTiers() As String
            Get
                ' Triggers the lazy load on first access. Returns an empty string when no tiers
                ' could be obtained.
                LoadTiers()
                If _Tiers Is Nothing Then
                    Return String.Empty
                Else
                    Return _Tiers.DenominationTiers
                End If
            End Get
        End Property
        Public ReadOnly Property CommuneTiers() As String
            Get
                LoadTiers()
                If _Tiers Is Nothing Then
                    Return String.Empty
                Else
                    Return _Tiers.CommuneTiers
                End If
            End Get
        End Property
        Public ReadOnly Property NomCommuneTiers() As String
            Get
                ' Three outcomes are possible. A missing or invalid identifier gives an empty
                ' string. A valid identifier whose tiers cannot be loaded gives a visible marker
                ' text. Otherwise the result is "denomination - commune" formatted with the
                ' invariant culture.
                If _NumTiers Is Nothing OrElse _NumTiers.IsValid = False Then
                    Return String.Empty
                Else
                    LoadTiers()
                    If _Tiers Is Nothing Then
                        Return "==> Impossible de charger le tiers <=="
                    Else
                        Return "{0} - {1}".ToFormatInvariant(Me.DenominationTiers, Me.CommuneTiers)
                    End If
                End If
            End Get
        End Property
        ''' <summary>
        ''' Runs the lookup at most once per reset of _LoadedTiers. With no identifier, the result
        ''' is cached as Nothing without any lookup.
        ''' </summary>
        Private Sub LoadTiers()
            If _LoadedTiers = False Then
                If _NumTiers Is Nothing Then
                    _Tiers = Nothing
                Else
                    _Tiers = Tiers.LoadTiers(_NumTiers)
                End If
                _LoadedTiers = True
            End If
        End Sub
        Private _Tiers As Tiers

        ''' <summary>
        ''' Date de l'opération
        ''' </summary>
        Public Property DateOperation() As Date
            Get
                Return Me._DateOperation
            End Get
            Set(ByVal value As Date)
                If Not Object.Equals(_DateOperation, value) Then
                    OnPropertyChanging("DateOperation", "LibelleDateOperation")
                    Me._DateOperation = value
                    OnPropertyChanged("DateOperation", "LibelleDateOperation")
                End If
            End Set
        End Property
        Private _DateOperation As Date
        Public ReadOnly Property LibelleDateOperation() As String
            Get
                ' Uses the current culture's short date and short time patterns, joined by a
                ' space.
                Return _DateOperation.ToShortDateString & " " & _
                       _DateOperation.ToShortTimeString
            End Get
        End Property

        ''' <summary>
        ''' Sens du mouvement (Ajout ou retrait de documents)
        ''' </summary>
        Public ReadOnly Property Sens() As SensMvtDocCirc
            Get
                Return _Sens
            End Get
        End Property

        ''' <summary>
        ''' Indicateur s'il s'agit d'un ajout de documents
        ''' </summary>
        Public Property ModeAjout() As Boolean
            Get
                Return (_Sens = SensMvtDocCirc.Ajouter)
            End Get
            Set(ByVal value As Boolean)
                ' _IsChangingMode is shared with ModeRetrait. Any ModeAjout or ModeRetrait set
                ' made from inside the change notifications of this set is ignored, which stops
                ' the two mirrored properties from re-entering each other.
                If _IsChangingMode = False Then
                    _IsChangingMode = True
                    Dim tmpSens As SensMvtDocCirc
                    If value Then
                        tmpSens = SensMvtDocCirc.Ajouter
                    Else
                        tmpSens = SensMvtDocCirc.Retirer
                    End If
                    ' Sens, ModeAjout and ModeRetrait are all views of _Sens, so they are notified
                    ' as one change.
                    If Not Object.Equals(_Sens, tmpSens) Then
                        OnPropertyChanging("Sens", "ModeAjout", "ModeRetrait")
                        _Sens = tmpSens
                        OnPropertyChanged("Sens", "ModeAjout", "ModeRetrait")
                    End If
                    _IsChangingMode = False
                End If
            End Set
        End Property
        ''' <summary>
        ''' Direction of the movement. It is taken from the sign of the stored count, or set through
        ''' ModeAjout or ModeRetrait.
        ''' </summary>
        Private _Sens As SensMvtDocCirc
        Private _IsChangingMode As Boolean

        ''' <summary>
        ''' Indicateur s'il s'agit d'un retrait de documents
        ''' </summary>
        Public Property ModeRetrait() As Boolean
            Get
                Return (_Sens = SensMvtDocCirc.Retirer)
            End Get
            Set(ByVal value As Boolean)
                ' Mirror of ModeAjout. True selects Retirer, and False selects Ajouter.
                If _IsChangingMode = False Then
                    _IsChangingMode = True
                    Dim tmpSens As SensMvtDocCirc
                    If value Then
                        tmpSens = SensMvtDocCirc.Retirer
                    Else
                        tmpSens = SensMvtDocCirc.Ajouter
                    End If
                    If Not Object.Equals(_Sens, tmpSens) Then
                        OnPropertyChanging("Sens", "ModeAjout", "ModeRetrait")
                        _Sens = tmpSens
                        OnPropertyChanged("Sens", "ModeAjout", "ModeRetrait")
                    End If
                    _IsChangingMode = False
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nombre de documents
        ''' </summary>
        Public Property NombreDocuments() As Decimal
            Get
                Return Me._NbDocuments
            End Get
            Set(ByVal value As Decimal)
                ' Stores the value as given, while FillEntityFromDataRow stores an absolute value.
                ' The direction is carried separately by Sens.
                If Not Object.Equals(_NbDocuments, value) Then
                    OnPropertyChanging("NombreDocuments", "LibelleNombreDocuments")
                    Me._NbDocuments = value
                    OnPropertyChanged("NombreDocuments", "LibelleNombreDocuments")
                End If
            End Set
        End Property
        Private _NbDocuments As Decimal
        Public ReadOnly Property LibelleNombreDocuments() As String
            Get
                ' The sign shown comes from Sens, not from the stored number. For example, Retirer
                ' with 12 gives "- 12", and N0 shows no decimal places.
                If Me.Sens = SensMvtDocCirc.Ajouter Then
                    Return "+ {0:N0}".ToFormat(Math.Abs(Me.NombreDocuments))
                Else
                    Return "- {0:N0}".ToFormat(Math.Abs(Me.NombreDocuments))
                End If
            End Get
        End Property

        ''' <summary>
        ''' Commentaire
        ''' </summary>
        Public Property Commentaire() As String
            Get
                Return Me._Commentaire
            End Get
            Set(ByVal value As String)
                ' Object.Equals treats Nothing and an empty string as different, so switching
                ' between them raises a notification.
                If Not Object.Equals(_Commentaire, value) Then
                    OnPropertyChanging("Commentaire")
                    Me._Commentaire = value
                    OnPropertyChanged("Commentaire")
                End If
            End Set
        End Property
        Private _Commentaire As String

#End Region

    End Class


End Namespace
