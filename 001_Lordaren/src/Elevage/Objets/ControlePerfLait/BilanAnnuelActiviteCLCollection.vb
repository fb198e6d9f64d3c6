' Builds yearly activity summaries by regrouping monthly BilanActiviteCL records. Each public Load
' checks its argument and hands off to the matching InternalLoad. InternalLoad loads the months
' through BilanActiviteCLCollection.Load, can drop the current month, groups the rest, and wraps
' each group in a BilanAnnuelActiviteCL. Loading by year groups by controller number, so there is
' one summary per controller. Loading by sector groups by year number, so there is one summary per
' year. The constructors are private, so instances come only from NewInstance or Load.
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.Data

Namespace Elevage.Objets.ControlePerfLait

    <Serializable()> _
    Public NotInheritable Class BilanAnnuelActiviteCLCollection
        Inherits BaseEntityCollection(Of BilanAnnuelActiviteCL)

#Region " Constructeur "

        ''' <summary>
        ''' Private, so callers must go through NewInstance or one of the Load overloads.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Deserialization constructor; it forwards the serialization info to the base collection.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Méthodes & Fonctions "

#Region "Objet métier"

#Region " Sérialisation binaire "

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#End Region

#Region " Fabriques & Chargements "

        Public Shared Function NewInstance() As BilanAnnuelActiviteCLCollection
            Return New BilanAnnuelActiviteCLCollection
        End Function

        ''' <summary>
        ''' Builds a collection from an existing sequence through InitializeCollection, without
        ''' touching the database.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BilanAnnuelActiviteCL)) As BilanAnnuelActiviteCLCollection
            Dim col As BilanAnnuelActiviteCLCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        ''' <summary>
        ''' Overload without a handler; it passes Nothing as the handler to InternalLoad.
        ''' </summary>
        Public Shared Function Load(ByVal an As Annee, ByVal sansMoisCourant As Boolean) As BilanAnnuelActiviteCLCollection
            If (an Is Nothing) Then
                Throw New ArgumentNullException("an")
            End If
            Return InternalLoad(an, sansMoisCourant, Nothing)
        End Function

        ''' <summary>
        ''' The handler is passed unchanged down to BilanActiviteCLCollection.Load.
        ''' </summary>
        Public Shared Function Load(ByVal an As Annee, ByVal sansMoisCourant As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanAnnuelActiviteCLCollection
            If (an Is Nothing) Then
                Throw New ArgumentNullException("an")
            End If
            Return InternalLoad(an, sansMoisCourant, handler)
        End Function

        ''' <summary>
        ''' The parameter is named controleur but is typed Belterex.Secteur; the months it loads are
        ''' grouped by year, not by controller.
        ''' </summary>
        Public Shared Function Load(ByVal controleur As Belterex.Secteur, ByVal sansMoisCourant As Boolean) As BilanAnnuelActiviteCLCollection
            If (controleur Is Nothing) Then
                Throw New ArgumentNullException("controleur")
            End If
            Return InternalLoad(controleur, sansMoisCourant, Nothing)
        End Function

        Public Shared Function Load(ByVal controleur As Belterex.Secteur, ByVal sansMoisCourant As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanAnnuelActiviteCLCollection
            If (controleur Is Nothing) Then
                Throw New ArgumentNullException("controleur")
            End If
            Return InternalLoad(controleur, sansMoisCourant, handler)
        End Function

        ''' <summary>
        ''' A Nothing result from the monthly load stays Nothing, while an empty result becomes an
        ''' empty collection, so callers can tell the two cases apart.
        ''' </summary>
        Private Shared Function InternalLoad(ByVal an As Annee, ByVal sansMoisCourant As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanAnnuelActiviteCLCollection
            Dim bilanAnnee As BilanActiviteCLCollection = BilanActiviteCLCollection.Load(an, handler)
            If (bilanAnnee Is Nothing) Then
                Return Nothing
            End If
            If (bilanAnnee.Count = 0) Then
                Return New BilanAnnuelActiviteCLCollection
            End If
            ' Groups are keyed by NumeroControleur. For example, months from two distinct
            ' controller numbers give two groups and so two annual summaries.
            Dim temp As New Dictionary(Of String, BilanActiviteCLCollection)
            For Each bilanMois As BilanActiviteCL In bilanAnnee
                ' When sansMoisCourant is True, months whose Situation is Courant are left out. If
                ' that removes every month, the result is an empty collection.
                If (sansMoisCourant) Then
                    If (bilanMois.Mois.Situation = SituationTemporelle.Courant) Then
                        Continue For
                    End If
                End If
                ' A key is created only together with its first month, so every group holds at
                ' least one month by the time the second loop runs.
                If (temp.ContainsKey(bilanMois.NumeroControleur)) Then
                    temp(bilanMois.NumeroControleur).Add(bilanMois)
                Else
                    temp.Add(bilanMois.NumeroControleur, BilanActiviteCLCollection.NewInstance())
                    temp(bilanMois.NumeroControleur).Add(bilanMois)
                End If
            Next
            Dim tempColl As New BilanAnnuelActiviteCLCollection
            For Each bilanMois As BilanActiviteCLCollection In temp.Values
                If (bilanMois Is Nothing) Or (bilanMois.Count = 0) Then
                    Continue For
                End If
                ' Secteur and Annee come from the group's first month, so all months in a group
                ' are expected to share them. sansMoisCourant is also passed to the summary.
                Dim bilanAnnuel As New BilanAnnuelActiviteCL(bilanMois.Item(0).Secteur, bilanMois.Item(0).Annee, sansMoisCourant)
                bilanAnnuel.Add(bilanMois)
                tempColl.Add(bilanAnnuel)
            Next
            Return tempColl
        End Function

        ''' <summary>
        ''' Same steps as the by-year load, but keyed on Annee.AnneeNumber. Monthly records from two
        ''' distinct years give two summaries.
        ''' </summary>
        Private Shared Function InternalLoad(ByVal controleur As Belterex.Secteur, ByVal sansMoisCourant As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanAnnuelActiviteCLCollection
            Dim bilanAnnee As BilanActiviteCLCollection = BilanActiviteCLCollection.Load(controleur, handler)
            If (bilanAnnee Is Nothing) Then
                Return Nothing
            End If
            If (bilanAnnee.Count = 0) Then
                Return New BilanAnnuelActiviteCLCollection
            End If
            Dim temp As New Dictionary(Of Integer, BilanActiviteCLCollection)
            For Each bilanMois As BilanActiviteCL In bilanAnnee
                If (sansMoisCourant) Then
                    If (bilanMois.Mois.Situation = SituationTemporelle.Courant) Then
                        Continue For
                    End If
                End If
                If (temp.ContainsKey(bilanMois.Annee.AnneeNumber)) Then
                    temp(bilanMois.Annee.AnneeNumber).Add(bilanMois)
                Else
                    temp.Add(bilanMois.Annee.AnneeNumber, BilanActiviteCLCollection.NewInstance())
                    temp(bilanMois.Annee.AnneeNumber).Add(bilanMois)
                End If
            Next
            Dim tempColl As New BilanAnnuelActiviteCLCollection
            For Each bilanMois As BilanActiviteCLCollection In temp.Values
                If (bilanMois Is Nothing) Or (bilanMois.Count = 0) Then
                    Continue For
                End If
                ' The first month supplies the sector and year for the whole year group.
                Dim bilanAnnuel As New BilanAnnuelActiviteCL(bilanMois.Item(0).Secteur, bilanMois.Item(0).Annee, sansMoisCourant)
                bilanAnnuel.Add(bilanMois)
                tempColl.Add(bilanAnnuel)
            Next
            Return tempColl
        End Function

#End Region

#End Region

    End Class

End Namespace
