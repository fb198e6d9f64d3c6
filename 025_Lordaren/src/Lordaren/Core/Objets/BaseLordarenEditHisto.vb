' Adds an organisation code and four authorisation rules, for display, add, modify and delete, to
' a SQL Server edit-history base. Only the code is stored, and Organisme and its labels are looked
' up from it on each read. Changing the organisation through either setter raises notifications
' for the code, the organisation and both labels. MajOrganisme then recomputes all four rights
' through GiveAutorisation with one user and one organisation. The code and the four rules are
' serialized after the base data in a fixed order.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Common
Imports Lordaren.InterServices.Objets

Namespace Lordaren.Core.Objets
    ''' <summary>
    ''' Cette classe fournit les fonctionnalités de base pour un EditHisto.
    ''' Il est plus pratique de dériver votre classe métier de cette classe plutôt que de dériver d'un BaseDatatEdit
    ''' Dérivez une classe de cette classe, vous aurez de la magie noire gratuitement. De la magie blanche dans une certaine
    ''' mesure mais bon.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public MustInherit Class BaseLordarenEditHisto
        Inherits GallaTor.Objets.Editions.SqlServer.SqlServerBaseEditHisto

#Region " Champs "

        ''' <summary>
        ''' Empty string when there is no organisation. Unlike the data entity classes, this class
        ''' keeps no accounting code alongside it.
        ''' </summary>
        Private _CdOrganisme As String
        ''' <summary>
        ''' Each rule maps to one right: display, add, modify, delete. That order is kept in the
        ''' constructors, in serialization and in MajOrganisme.
        ''' </summary>
        Private _RegleAffichage As RegleAutorisationEntite
        Private _RegleAjout As RegleAutorisationEntite
        Private _RegleModification As RegleAutorisationEntite
        Private _RegleSuppression As RegleAutorisationEntite

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Sets the organisation code to empty and does not call MajOrganisme, so no right is
        ''' computed here.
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
        End Sub

        Protected Sub New(ByVal regleAffichage As RegleAutorisationEntite, _
                          ByVal regleAjout As RegleAutorisationEntite, _
                          ByVal regleModification As RegleAutorisationEntite, _
                          ByVal regleSuppression As RegleAutorisationEntite, _
                          ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
            _RegleAffichage = regleAffichage
            _RegleAjout = regleAjout
            _RegleModification = regleModification
            _RegleSuppression = regleSuppression
            ' The four rules are set first because MajOrganisme reads them to compute the rights
            ' for the loaded row.
            MajOrganisme()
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
        ''' Writes the code and then the four rules as integers. InternalDeserializeOwnedData reads
        ''' them in the same order, so both methods must change together.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdOrganisme)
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
                ' Equal identifiers, including Nothing over an empty code, exit without
                ' notifications and without recomputing the rights.
                If object.Equals(_CdOrganisme, code) Then Exit Property

                ' Only four properties are named because this class has no accounting code to
                ' update.
                OnPropertyChanging("CodeOrganisme", "Organisme", "LibelleOrganismeNomCourt", "LibelleOrganismeNomLong")
                _CdOrganisme = If(Value Is Nothing, String.Empty, Value.IdOrganisme)
                OnPropertyChanged("CodeOrganisme", "Organisme", "LibelleOrganismeNomCourt", "LibelleOrganismeNomLong")
                MajOrganisme()
            End Set
        End Property

        Protected Property CodeOrganisme() As String
            Get
                Return _CdOrganisme
            End Get
            Set(ByVal Value As String)
                If object.Equals(_CdOrganisme, Value) Then Exit Property

                OnPropertyChanging("CodeOrganisme", "Organisme", "LibelleOrganismeNomCourt", "LibelleOrganismeNomLong")
                Dim org As Organisme = Organisme.GetOrganisme(Value)
                ' A code that GetOrganisme cannot resolve is stored as an empty string, although
                ' the notifications have already been raised.
                _CdOrganisme = If(org Is Nothing, String.Empty, org.IdOrganisme)
                OnPropertyChanged("CodeOrganisme", "Organisme", "LibelleOrganismeNomCourt", "LibelleOrganismeNomLong")
                MajOrganisme()
            End Set
        End Property

        Public ReadOnly Property LibelleOrganismeNomCourt() As String
            Get
                ' Looks up the organisation from the stored code. The result is an empty string
                ' when the code resolves to no organisation.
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

#End Region

#Region " Methodes "
        ''' <summary>
        ''' CurrentUser must be a LordarenUser, or DirectCast throws. The same user and organisation
        ''' are used for all four rights.
        ''' </summary>
        Private Sub MajOrganisme()
            Dim user As Progs.Objets.Security.LordarenUser = DirectCast(CurrentUser, Progs.Objets.Security.LordarenUser)
            Dim org As Organisme = Organisme
            ' For example, with ToujoursAutorise for display and JamaisAutorise for delete, the
            ' entity can be shown but not deleted, whatever its organisation.
            SetIsAllowedAffichage(GiveAutorisation(_RegleAffichage, user, org))
            SetIsAllowedAjout(GiveAutorisation(_RegleAjout, user, org))
            SetIsAllowedModification(GiveAutorisation(_RegleModification, user, org))
            SetIsAllowedSuppression(GiveAutorisation(_RegleSuppression, user, org))
        End Sub
#End Region

    End Class
End Namespace
