' Adds an organisation, its accounting code and four authorisation rules, for display, add, modify
' and delete, to a SQL Server updatable entity. Only the two codes are stored, and Organisme,
' Comptabilite and the labels are looked up from them on each read. Either organisation setter
' updates both codes, raises notifications for all six dependent properties and then calls
' MajOrganisme. MajOrganisme recomputes the four rights through GiveAutorisation. The two codes
' and the four rules are serialized after the base data in a fixed order. Some constructors load a
' row without setting rules or computing rights.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Common
Imports Lordaren.InterServices.Objets

Namespace Lordaren.Core.Objets
    ''' <summary>
    ''' Cette classe fournit les fonctionnalités de base pour un UpdatableDataEntity.
    ''' Il est plus pratique de dériver votre classe métier de cette classe plutôt que de dériver d'un BaseDataEntity.
    ''' Dérivez une classe de cette classe, vous aurez de la magie noire gratuitement. De la magie blanche dans une certaine
    ''' mesure mais bon.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public MustInherit Class BaseLordarenUpdatableDataEntity
        Inherits GallaTor.Objets.Core.SqlServer.SqlServerUpdatableDataEntity

#Region " Champs "
        ''' <summary>
        ''' Organisation and accounting codes. The setters keep them together, and both are empty
        ''' when there is no organisation.
        ''' </summary>
        Private _CdOrganisme As String
        Private _CdComptabilite As String
        ''' <summary>
        ''' One rule per right: display, add, modify, delete. The same order is kept in the
        ''' constructors, in serialization and in MajOrganisme.
        ''' </summary>
        Private _RegleAffichage As RegleAutorisationEntite
        Private _RegleAjout As RegleAutorisationEntite
        Private _RegleModification As RegleAutorisationEntite
        Private _RegleSuppression As RegleAutorisationEntite
#End Region

#Region " Constructeurs "
        ''' <summary>
        ''' Sets no rule and no code and does not call MajOrganisme, so the fields keep their type
        ''' defaults.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets the four rules and empty codes but computes no rights until an organisation setter
        ''' runs.
        ''' </summary>
        Protected Sub New(ByVal regleAffichage As RegleAutorisationEntite, _
                          ByVal regleAjout As RegleAutorisationEntite, _
                          ByVal regleModification As RegleAutorisationEntite, _
                          ByVal regleSuppression As RegleAutorisationEntite)
            MyBase.New()
            _RegleAffichage = regleAffichage
            _RegleAjout = regleAjout
            _RegleModification = regleModification
            _RegleSuppression = regleSuppression

            ' valeurs par défaut
            _CdOrganisme = String.Empty
            _CdComptabilite = String.Empty
        End Sub

        Protected Sub New(ByVal regleAffichage As RegleAutorisationEntite, _
                          ByVal regleAjout As RegleAutorisationEntite, _
                          ByVal regleModification As RegleAutorisationEntite, _
                          ByVal regleSuppression As RegleAutorisationEntite, _
                          ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' The rules are assigned after the base has loaded the row and before MajOrganisme,
            ' which needs them to compute the four rights.
            MyBase.New(dRow, rowPosition)
            _RegleAffichage = regleAffichage
            _RegleAjout = regleAjout
            _RegleModification = regleModification
            _RegleSuppression = regleSuppression
            MajOrganisme()
        End Sub

        ''' <summary>
        ''' Loads from the row only. The rules are not assigned and MajOrganisme is not called.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Same as the row constructor and also passes bNoDatastateChangeToPersistant to the base.
        ''' No rule is set and no right is computed here.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub

#End Region

#Region " Serialization "
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes six values after the base data: both codes, then the four rules as integers.
        ''' InternalDeserializeOwnedData reads them in this same order, so a change to one method
        ''' needs the same change in the other.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdOrganisme)
            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(CInt(_RegleAffichage))
            writer.WriteOptimized(CInt(_RegleAjout))
            writer.WriteOptimized(CInt(_RegleModification))
            writer.WriteOptimized(CInt(_RegleSuppression))
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _CdOrganisme = .ReadOptimizedString
                _CdComptabilite = .ReadOptimizedString
                _RegleAffichage = CType(.ReadOptimizedUInt32, RegleAutorisationEntite)
                _RegleAjout = CType(.ReadOptimizedUInt32, RegleAutorisationEntite)
                _RegleModification = CType(.ReadOptimizedUInt32, RegleAutorisationEntite)
                _RegleSuppression = CType(.ReadOptimizedUInt32, RegleAutorisationEntite)
            End With
        End Sub

#End Region

#Region " Propriétés publiques "

        Protected Property Organisme() As Organisme
            Get
                Return Organisme.GetOrganisme(_CdOrganisme)
            End Get
            Set(ByVal Value As Organisme)
                Dim code As String = If(Value Is Nothing, String.Empty, Value.IdOrganisme)
                ' Compares identifiers, so assigning Nothing over an empty code, or another
                ' instance with the same IdOrganisme, exits with no notification.
                If object.Equals(_CdOrganisme, code) Then Exit Property

                ' All six properties derived from the codes are announced, because the labels, the
                ' accounting code and Comptabilite follow the organisation.
                OnPropertyChanging("CodeOrganisme", "Organisme", "LibelleOrganismeNomCourt", "LibelleOrganismeNomLong", "CodeComptabilite", "Comptabilite")
                If Value Is Nothing Then
                    _CdOrganisme = String.Empty
                    _CdComptabilite = String.Empty
                Else
                    _CdOrganisme = Value.IdOrganisme
                    _CdComptabilite = Value.CodeComptabilite
                End If
                OnPropertyChanged("CodeOrganisme", "Organisme", "LibelleOrganismeNomCourt", "LibelleOrganismeNomLong", "CodeComptabilite", "Comptabilite")
                ' The rights are recomputed after the codes change because the organisation-based
                ' rules depend on the organisation.
                MajOrganisme()
            End Set
        End Property

        Protected Property CodeOrganisme() As String
            Get
                Return _CdOrganisme
            End Get
            Set(ByVal Value As String)
                If object.Equals(_CdOrganisme, Value) Then Exit Property

                OnPropertyChanging("CodeOrganisme", "Organisme", "LibelleOrganismeNomCourt", "LibelleOrganismeNomLong", "CodeComptabilite", "Comptabilite")
                ' The stored codes come from the resolved organisation. An unknown code such as
                ' "X" therefore raises both notifications but leaves both codes empty.
                Dim org As Organisme = Organisme.GetOrganisme(Value)
                If org Is Nothing Then
                    _CdOrganisme = String.Empty
                    _CdComptabilite = String.Empty
                Else
                    _CdOrganisme = org.IdOrganisme
                    _CdComptabilite = org.CodeComptabilite
                End If
                OnPropertyChanged("CodeOrganisme", "Organisme", "LibelleOrganismeNomCourt", "LibelleOrganismeNomLong", "CodeComptabilite", "Comptabilite")
                MajOrganisme()
            End Set
        End Property

        Public ReadOnly Property LibelleOrganismeNomCourt() As String
            Get
                ' Each read of Organisme repeats the lookup by code. Without an organisation the
                ' label is an empty string.
                If Organisme IsNot Nothing Then Return Organisme.LibelleCourt
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleOrganismeNomLong() As String
            Get
                If Organisme IsNot Nothing Then Return Organisme.LibelleLong
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Read-only from outside. It changes only through the two organisation setters, which copy
        ''' it from the organisation.
        ''' </summary>
        Public ReadOnly Property CodeComptabilite() As String
            Get
                Return _CdComptabilite
            End Get
        End Property

        ''' <summary>
        ''' Looked up on each read from the stored accounting code.
        ''' </summary>
        Public ReadOnly Property Comptabilite() As Comptabilite
            Get
                Return Comptabilite.GetComptabilite(_CdComptabilite)
            End Get
        End Property

#End Region

#Region " Methodes "

        ''' <summary>
        ''' CurrentUser must be a LordarenUser, or DirectCast throws InvalidCastException. One user
        ''' and organisation serve all four rights.
        ''' </summary>
        Private Sub MajOrganisme()
            Dim user As Progs.Objets.Security.LordarenUser = DirectCast(CurrentUser, Progs.Objets.Security.LordarenUser)
            Dim org As Organisme = Organisme
            ' For example, with SelonOrganismesAutorises for modify, the entity is editable only
            ' when its organisation is in the user's AllowedOrganismes and is not Nothing.
            SetIsAllowedAffichage(GiveAutorisation(_RegleAffichage, user, org))
            SetIsAllowedAjout(GiveAutorisation(_RegleAjout, user, org))
            SetIsAllowedModification(GiveAutorisation(_RegleModification, user, org))
            SetIsAllowedSuppression(GiveAutorisation(_RegleSuppression, user, org))
        End Sub

#End Region

    End Class
End Namespace
