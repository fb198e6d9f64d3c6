' Describes a contribution form for one Organisme over a range of years, with an espece, a
' contribution sub-type and an id. OrganismeUniqueId combines that id with the organisme's own id.
' Both protected constructors, the explicit one and the copy one, go through Initialize, which
' requires minAnnee to be strictly below maxAnnee. After construction the values can only be read.
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCotisation
Public Class BonCotisation
    Private _Organisme As Organisme
    Private _MinAnnee As Annee
    Private _MaxAnnee As Annee
    Private _Espece As String
    Private _SousTypeCotis As String
    Private _UniqueId As String

    ''' <summary>
    ''' orga, minAnnee and maxAnnee must not be Nothing; espece, sousTypeCotis and uniqueId are
    ''' stored as given and may be Nothing.
    ''' </summary>
    Protected Sub New(orga As Organisme, minAnnee As Annee, maxAnnee As Annee, espece As String, sousTypeCotis As String, uniqueId As String)
        ' Ctrl
        If (orga Is Nothing) Then Throw New ArgumentNullException("orga")
        If (minAnnee Is Nothing) Then Throw New ArgumentNullException("minAnnee")
        If (maxAnnee Is Nothing) Then Throw New ArgumentNullException("maxAnnee")
        ' ---
        Initialize(orga, minAnnee, maxAnnee, espece, sousTypeCotis, uniqueId)
    End Sub
    ''' <summary>
    ''' Copies the source's values, which Initialize then checks again against the year rule.
    ''' </summary>
    Protected Sub New(bon As BonCotisation)
        ' Ctrl
        If (bon Is Nothing) Then Throw New ArgumentNullException("bon")
        ' ---
        With bon
            Call Initialize(.Organisme, .MinimumAnnee, .MaximumAnnee, .Espece, .SousTypeCotisation, .UniqueId)
        End With
    End Sub
    Private Sub Initialize(orga As Organisme, minAnnee As Annee, maxAnnee As Annee, espece As String, sousTypeCotis As String, uniqueID As String)
        ' Initialisations
        _Organisme = orga
        ' Uses Annee's >= operator. Equal years throw as well, because the rule is strict.
        If (minAnnee >= maxAnnee) Then Throw New InvalidOperationException("La valeur du paramètre <minAnnee> doit être inféreure stricte à la valeur du paramètre <maxAnnee>")
        _MinAnnee = minAnnee
        _MaxAnnee = maxAnnee
        _Espece = espece
        _SousTypeCotis = sousTypeCotis
        ' Id unique
        _UniqueId = uniqueID
    End Sub

    Public ReadOnly Property Organisme As Organisme
        Get
            Return _Organisme
        End Get
    End Property
    Public ReadOnly Property MinimumAnnee As Annee
        Get
            Return _MinAnnee
        End Get
    End Property
    Public ReadOnly Property MaximumAnnee As Annee
        Get
            Return _MaxAnnee
        End Get
    End Property
    Public ReadOnly Property Espece As String
        Get
            Return _Espece
        End Get
    End Property
    Public ReadOnly Property SousTypeCotisation As String
        Get
            Return _SousTypeCotis
        End Get
    End Property
    Public ReadOnly Property UniqueId As String
        Get
            Return _UniqueId
        End Get
    End Property
    ''' <summary>
    ''' Example: IdOrganisme "A12" and UniqueId "COT" give "A12_COT".
    ''' </summary>
    Public ReadOnly Property OrganismeUniqueId As String
        Get
            ' Gives an empty string unless the organisme has an IdOrganisme and UniqueId is
            ' non-empty. The result combines the organisme id with the unique id.
            Return If(Organisme IsNot Nothing AndAlso Not String.IsNullOrEmpty(Organisme.IdOrganisme) AndAlso Not String.IsNullOrEmpty(UniqueId), Organisme.IdOrganisme & "_" & _UniqueId, String.Empty)
        End Get
    End Property
End Class
End Namespace
