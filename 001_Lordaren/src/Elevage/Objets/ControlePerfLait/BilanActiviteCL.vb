Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.Elevage.Data
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.ControlePerfLait
    ''' <summary>
    ''' Read-only monthly total of one activity type for one controller. There are no setters:
    ''' fields come only from a data row or from deserialization, and the zone is resolved lazily.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BilanActiviteCL
        Inherits DataEntity
        Implements ICopyable(Of BilanActiviteCL)

        ' Champs privés 
        Private _Controleur As String
        Private _TypeActivite As String
        Private _DureeActivites As DureeActiviteCL
        Private _NbActivites As Int16
        Private _Mois As Mois
        Private _DMAJ As Date

        ' Objets liés
        Private _Secteur As Lordaren.Elevage.Objets.Belterex.Secteur
        ''' <summary>
        ''' Set only by the Zone getter or by deserialization; FillEntityFromDataRow leaves it
        ''' unset.
        ''' </summary>
        Private _Zone As ZoneCL

        ''' <summary>
        ''' Constructeur restreint utilisé pour le chargement d'un objet
        ''' avec son pointeur sur sa table de données.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' Constructeur utilisé pour la désérialisation.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#Region " Custom serialization "

        ''' <summary>
        ''' Set the SerializationInfo object with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The object to populate with serialization information.</param>
        ''' <param name="context">The destination context of the serialization. Can be null.</param>
        <SecurityCritical()>
        Public Overrides Sub GetObjectData( _
            ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Serializes the data that is owned by this instance.
        ''' </summary>
        ''' <param name="writer">The <see cref="GallaTor.FastSerializer.SerializationWriter">SerializationWriter</see> over which 
        ''' to serialize the data.</param>
        ''' <param name="context">An optional application-specific context. Can be null.</param>
        Protected Overrides Sub InternalSerializeOwnedData( _
            ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            ' The field order here must match InternalDeserializeOwnedData exactly. A new field
            ' must go at the same position in both methods. The linked Secteur and Zone objects
            ' are written too, so a cached zone survives a round trip.
            writer.WriteOptimized(Me._Controleur)
            writer.WriteOptimized(Me._TypeActivite)
            writer.WriteObject(Me._DureeActivites)
            writer.WriteOptimized(Me._NbActivites)
            writer.WriteObject(Me._Mois)
            writer.WriteOptimized(Me._DMAJ)
            writer.WriteObject(Me._Secteur)
            writer.WriteObject(Me._Zone)
        End Sub

        ''' <summary>
        ''' Deserializes the data that is owned by this instance.
        ''' </summary>
        ''' <param name="reader">The <see cref="GallaTor.FastSerializer.SerializationReader">SerializationReader</see> from which to get the data.</param>
        ''' <param name="context">An optional application-specific context. Can be null.</param>
        Protected Overrides Sub InternalDeserializeOwnedData( _
            ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Read back in the same order the fields were written.
                Me._Controleur = .ReadOptimizedString()
                Me._TypeActivite = .ReadOptimizedString()
                Me._DureeActivites = DirectCast(.ReadObject(), DureeActiviteCL)
                Me._NbActivites = .ReadOptimizedInt16()
                Me._Mois = DirectCast(.ReadObject(), Mois)
                Me._DMAJ = .ReadOptimizedDateTime()
                Me._Secteur = DirectCast(.ReadObject(), Lordaren.Elevage.Objets.Belterex.Secteur)
                Me._Zone = DirectCast(.ReadObject(), ZoneCL)
            End With
        End Sub

#End Region

#Region "Copie de l'entité métier"

        ''' <summary>
        ''' Retourne une copie de cette entité métier.
        ''' </summary>
        Public Shadows Function Copy() As BilanActiviteCL Implements ICopyable(Of BilanActiviteCL).Copy
            Return DirectCast(CopyCore(), BilanActiviteCL)
        End Function

#End Region

#Region " Propriétés en lecture seule "

        ''' <summary>
        ''' Retourne l'identité métier de l'objet.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The identity is built from controller, month and activity type. For example,
                ' controller "SE123" with activity "VISITE" gives "SE123-" followed by the month
                ' text, then ":VISITE".
                Return "{0}-{1}:{2}".ToFormatInvariant( _
                    Me._Controleur, Me._Mois.ToString(), Me._TypeActivite)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type "métier" de cet objet.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Bilan d'activité CL"
            End Get
        End Property

#End Region

#Region " FillEntityFromDataRow "

        ''' <summary>
        ''' Renseigne les membres de l'entité métier avec les informations
        ''' de la ligne passée en argument.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            Me._Controleur = dRow("Controleur").ToString()
            Me._TypeActivite = dRow("TypeActivite").ToString()
            Me._DureeActivites = New DureeActiviteCL(CType(dRow("TotalMinutes"), Integer))
            ' Converting to Int16 throws OverflowException for counts above 32767. Any conversion
            ' in this method throws on a DBNull column.
            Me._NbActivites = CType(dRow("NbActivites"), Int16)
            ' Year and month arrive as separate columns and are passed as text.
            Me._Mois = New Mois(dRow("Annee").ToString(), dRow("Mois").ToString())
            Me._DMAJ = CType(dRow("DMAJ"), Date)

            ' This must run after _Controleur is set, because NumeroSecteur is derived from it. An
            ' unknown sector leaves _Secteur as Nothing, and the name properties then return empty
            ' strings.
            Me._Secteur = If(Lordaren.Elevage.Objets.Belterex.Secteur.SecteurExists(Me.NumeroSecteur), _
                Lordaren.Elevage.Objets.Belterex.Secteur.GetSecteur(Me.NumeroSecteur), Nothing)

        End Sub

#End Region

#Region " DataRow reloading "

        ''' <summary>
        ''' Relit les données concernant cette entité dans la base et 
        ''' retourne la ligne relue.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reloads by the same three values Load takes: controller, period and activity
                ' type.
                ' An unknown sector leaves Secteur empty: the controller number read from the row
                ' is used then.
                Return ReadData(If(Me.Secteur Is Nothing, Me._Controleur, Me.Secteur.NumeroControleur), _
                                Me.AnneeMois, Me.TypeActivite)
            End Get
        End Property

#End Region

#Region " Propriétés accessibles en lecture seule "

        ''' <summary>
        ''' Retourne le n° du controleur associé à ce bilan d'activité.
        ''' </summary>
        Public ReadOnly Property NumeroControleur() As String
            Get
                Return Me._Controleur
            End Get
        End Property

        ''' <summary>
        ''' Récupère le n° de secteur calculé à partir du n° de contrôleur.
        ''' </summary>
        Public ReadOnly Property NumeroSecteur() As String
            Get
                ' Derives the sector from the controller number. A 5-character value drops its
                ' 2-character type prefix, so "SE123" gives "123". A 3-character value is returned
                ' as is. An empty value, or any other length, gives an empty string.
                If String.IsNullOrEmpty(Me._Controleur) Then
                    Return String.Empty
                ElseIf Me._Controleur.Length = 3 Then
                    'Compat. ancienne version où le n° de secteur était stocké sans le type (SE, CO, AG).
                    Return Me._Controleur
                ElseIf Me._Controleur.Length <> 5 Then
                    Return String.Empty
                End If

                Return Me._Controleur.Substring(2, 3)
            End Get
        End Property

        ''' <summary>
        ''' Récupère l'objet <see cref="Lordaren.Elevage.Objets.Belterex.Secteur">secteur</see> associé à ce bilan.
        ''' </summary>
        Public ReadOnly Property Secteur() As Lordaren.Elevage.Objets.Belterex.Secteur
            Get
                Return Me._Secteur
            End Get
        End Property

        ''' <summary>
        ''' Récupère le nom du contrôleur dont on consulte le bilan d'activité.
        ''' </summary>
        Public ReadOnly Property NomControleur() As String
            Get
                If Me._Secteur IsNot Nothing Then
                    Return Me._Secteur.NomControleur
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nom complet du controleur avec son prenom.
        ''' </summary>
        Public ReadOnly Property NomControleurComplet() As String
            Get
                If Me._Secteur IsNot Nothing Then
                    Return Me.Secteur.NomControleurComplet
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Récupère la zone du contrôleur.
        ''' </summary>
        Public ReadOnly Property Zone() As ZoneCL
            Get
                ' Resolved on first read and then cached. A cached zone whose id is 0 is looked up
                ' again on every read.
                If Me._Zone Is Nothing OrElse Me._Zone.IdZoneCL = 0 Then
                    Dim affZone As AgentZoneCL = AgentZoneCL.Load(Me.NumeroSecteur)
                    ' EmptyZone is used when the agent has no assignment row. affZone.Zone returns
                    ' Nothing when the assigned code names no existing zone, and in that case it
                    ' also resets that assignment's code to 0.
                    Me._Zone = If(affZone Is Nothing, ZoneCL.EmptyZone, affZone.Zone)
                    If Me._Zone Is Nothing Then Me._Zone = ZoneCL.EmptyZone
                End If
                Return Me._Zone
            End Get
        End Property

        ''' <summary>
        ''' Retourne la zone de rattachement du controleur.
        ''' </summary>
        Public ReadOnly Property ZoneLibelle() As String
            Get
                Return Me.Zone.Libelle
            End Get
        End Property

        ''' <summary>
        ''' Récupère l'annee/mois considéré pour ce bilan.
        ''' </summary>
        Public ReadOnly Property AnneeMois() As String
            Get
                Return Me._Mois.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de l'activité considérée.
        ''' </summary>
        Public ReadOnly Property TypeActivite() As String
            Get
                Return Me._TypeActivite
            End Get
        End Property

        ''' <summary>
        ''' Retourne le temps passé pour une activité donnée durant le mois.
        ''' </summary>
        Public ReadOnly Property DureeActivite() As DureeActiviteCL
            Get
                Return Me._DureeActivites
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre total d'heures pour ce type d'activité.
        ''' </summary>
        Public ReadOnly Property Heures() As Integer
            Get
                ' Gives 0 when no duration is held; Minutes and LibelleDuree fall back the same
                ' way.
                Return If(Me._DureeActivites Is Nothing, 0, Me._DureeActivites.TotalHeures)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre total de minutes pour ce type d'activité.
        ''' </summary>
        Public ReadOnly Property Minutes() As Integer
            Get
                Return If(Me._DureeActivites Is Nothing, 0, Me._DureeActivites.Minutes)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le libellé de la durée de cette activité
        ''' </summary>
        Public ReadOnly Property LibelleDuree() As String
            Get
                Return If(Me._DureeActivites Is Nothing, String.Empty, Me._DureeActivites.LibelleDuree)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre d'activités identiques.
        ''' </summary>
        Public ReadOnly Property NombreActivites() As Int16
            Get
                Return Me._NbActivites
            End Get
        End Property

        ''' <summary>
        ''' Récupère l'année du bilan.
        ''' </summary>
        Public ReadOnly Property Annee() As Annee
            Get
                Return Me._Mois.Annee
            End Get
        End Property

        ''' <summary>
        ''' Récupère le mois en cours de traitement.
        ''' </summary>
        Public ReadOnly Property Mois() As Mois
            Get
                Return Me._Mois
            End Get
        End Property

        ''' <summary>
        ''' Récupère le numéro du moi traité.
        ''' </summary>
        Public ReadOnly Property NumeroMois() As NomMois
            Get
                Return Me._Mois.NumeroMois
            End Get
        End Property

        ''' <summary>
        ''' Retourne la date de mise à jour.
        ''' </summary>
        Public ReadOnly Property DateMaj() As Date
            Get
                Return Me._DMAJ
            End Get
        End Property

#End Region

#Region " Méthodes de base "

        ''' <summary>
        ''' Lit dans la base et retourne les données décrivant une activité.
        ''' </summary>
        ''' <param name="numeroControleur">Le numéro du contrôleur.</param>
        ''' <param name="anneeMois">La période traitée.</param>
        ''' <param name="typeActivite">Le libellé de l'activité.</param>
        Private Shared Function ReadData(ByVal numeroControleur As String, _
                                         ByVal anneeMois As String, ByVal typeActivite As String) As DataRow
            ' Keyed on the controller number, not on the sector number derived by NumeroSecteur.
            Return EdeDataWorker.NewInstance().GetDataRow( _
                CommandType.StoredProcedure, _
                "stats.sp_get_CL_BILAN_ACTIVITE", _
                New SqlParameter("@Controleur", numeroControleur), _
                New SqlParameter("@AnneeMois", anneeMois), _
                New SqlParameter("@TypeActivite", typeActivite))
        End Function

        ''' <summary>
        ''' Charge et retourne une instance de l'objet <see cref="BilanActiviteCL">BilanActiviteCL</see>
        ''' à partir du libellé de l'activité.
        ''' </summary>
        ''' <param name="controleur">Un <see cref="Lordaren.Elevage.Objets.Belterex.Secteur">Secteur</see> 
        ''' correspondant au contrôleur.</param>
        ''' <param name="anneeMois">La période traitée.</param>
        ''' <param name="typeActivite">Le libellé de l'activité.</param>
        Public Shared Function Load(ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
                                    ByVal anneeMois As String, ByVal typeActivite As String) As BilanActiviteCL
            ' Checked here because the controller's number is read.
            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")

            Dim row As DataRow = ReadData(controleur.NumeroControleur, anneeMois, typeActivite)
            ' Load returns Nothing when no row matches the three keys.
            If row IsNot Nothing Then
                Return New BilanActiviteCL(row, 1)
            End If
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
