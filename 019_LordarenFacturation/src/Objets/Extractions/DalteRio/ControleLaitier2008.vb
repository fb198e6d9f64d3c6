' Extracts the herds to invoice for milk recording in a given month.
' ControleLaitier2008Collection.Load runs a stored procedure, and each returned row becomes a
' ControleLaitier2008. While a row is filled, the entity copies its columns, then loads the herd
' as of month end. From that herd it derives the invoice type (auto-debit or invoice), an
' exemption flag and the contract type. The entity also writes and reads its own fields in a fixed
' order, so both routines must change together.
Imports System.Runtime.Serialization
Imports Lordaren.Elevage
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Objets.Extractions.DalteRio
<Serializable()> _
Public NotInheritable Class ControleLaitier2008
    Inherits GallaTor.Objets.Core.DataEntity
    Implements GallaTor.Objets.Core.ICopyable(Of ControleLaitier2008)

    ''' <summary>
    ''' Loaded in FillEntityFromDataRow from the row's herd number and month-end date.
    ''' NumeroCheptel, NomEleveur, Commune and Tiers all read from it.
    ''' </summary>
    Private _Cheptel As Cheptel
    Private _NumeroCheptel As IdentifiantCheptel
    Private _NbVachesPresentes As Integer
    ''' <summary>
    ''' "F" when the herd has no CLAIT auto-debit membership at month end, "P" otherwise. The label
    ''' field holds the matching text.
    ''' </summary>
    Private _TypeFacture As String
    Private _LibelleTypeFacture As String
    ''' <summary>
    ''' Derived from ResponsableMesure, NbTraiteObserve and FrequencePassage once those are read; it
    ''' is not a column of its own.
    ''' </summary>
    Private _TypeContrat As TypageProtocolePeseeCL
    Private _NatureControle As String
    Private _ResponsableMesure As String
    Private _NbTraiteObserve As String
    Private _FrequencePassage As String
    Private _PresenceRobot As Boolean
    Private _DtControle As Date
    Private _DtFinMois As Date
    Private _Secteur As String
    Private _AnneeMois As String
    ''' <summary>
    ''' True when the "FACL_BAXCO" herd complement is active at the moment the row is loaded.
    ''' </summary>
    Private _BallmannExemptCotisationBase As Boolean

#Region " Code de l'objet [Constructeurs] "

    ''' <summary>
    ''' The only constructors are private, one from a DataRow and one from serialization data, so
    ''' outside code gets instances through the collection.
    ''' </summary>
    Private Sub New(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

#End Region

#Region " Code de l'objet [Serialization personnalisée] "

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Fields are written in a fixed order that InternalDeserializeOwnedData must read back in
    ''' exactly the same order and with matching types. A new field must be added at the same
    ''' position in both routines, or every later value is misread.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        writer.WriteObject(Me._Cheptel)
        writer.WriteObject(Me._NumeroCheptel)
        writer.WriteOptimized(Me._NbVachesPresentes)
        writer.WriteOptimized(Me._TypeFacture)
        writer.WriteOptimized(Me._LibelleTypeFacture)
        ' The enum is stored as its Int32 value and rebuilt with CType when read.
        writer.WriteOptimized(CInt(Me._TypeContrat))
        writer.WriteOptimized(Me._NatureControle)
        writer.WriteOptimized(Me._ResponsableMesure)
        writer.WriteOptimized(Me._NbTraiteObserve)
        writer.WriteOptimized(Me._FrequencePassage)
        writer.Write(Me._PresenceRobot)
        writer.WriteOptimized(Me._DtControle)
        writer.WriteOptimized(Me._DtFinMois)
        writer.WriteOptimized(Me._Secteur)
        writer.WriteOptimized(Me._AnneeMois)
        ' Commentaire is an auto-property that is not filled from the row, so this stream is the
        ' only place it is carried.
        writer.WriteOptimized(Me.Commentaire)
        writer.Write(Me._BallmannExemptCotisationBase)
    End Sub

    ''' <summary>
    ''' Mirrors InternalSerializeOwnedData field for field. Each Read* call must match the writer
    ''' call at the same position (WriteOptimized string to ReadOptimizedString, Write Boolean to
    ''' ReadBoolean).
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            Me._Cheptel = DirectCast(.ReadObject(), Cheptel)
            Me._NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
            Me._NbVachesPresentes = .ReadOptimizedInt32()
            Me._TypeFacture = .ReadOptimizedString()
            Me._LibelleTypeFacture = .ReadOptimizedString()
            Me._TypeContrat = CType(.ReadOptimizedInt32(), TypageProtocolePeseeCL)
            Me._NatureControle = .ReadOptimizedString()
            Me._ResponsableMesure = .ReadOptimizedString()
            Me._NbTraiteObserve = .ReadOptimizedString()
            Me._FrequencePassage = .ReadOptimizedString()
            Me._PresenceRobot = .ReadBoolean()
            Me._DtControle = .ReadOptimizedDateTime()
            Me._DtFinMois = .ReadOptimizedDateTime()
            Me._Secteur = .ReadOptimizedString()
            Me._AnneeMois = .ReadOptimizedString()
            Me.Commentaire = .ReadOptimizedString()
            Me._BallmannExemptCotisationBase = .ReadBoolean()
        End With
    End Sub

#End Region

#Region " Code de l'objet [Cloning methods] "

    Public Shadows Function Copy() As ControleLaitier2008 Implements GallaTor.Objets.Core.ICopyable(Of ControleLaitier2008).Copy
        Return DirectCast(MyBase.CopyCore(), ControleLaitier2008)
    End Function

#End Region

#Region " Code de l'objet [Chargement des données de l'objet depuis la BDD] "

    ''' <summary>
    ''' Rows cannot be reloaded; the getter calls ThrowNoReloadSupportException, and the Return
    ''' after it only completes the getter.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            MyBase.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' A null column leaves its field at the type default (Nothing, 0, False or the default Date).
    ''' The derived fields below are computed after the columns are read, because they depend on
    ''' them.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

        ' The herd number is always built with the "FR" country prefix and the trimmed column
        ' text.
        If (Not dRow.IsNull("Cheptel")) Then Me._NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString.Trim())
        If (Not dRow.IsNull("NatureControle")) Then Me._NatureControle = dRow("NatureControle").ToString.Trim()
        If (Not dRow.IsNull("ResponsableMesure")) Then Me._ResponsableMesure = dRow("ResponsableMesure").ToString.Trim()
        If (Not dRow.IsNull("NbTraiteObserve")) Then Me._NbTraiteObserve = dRow("NbTraiteObserve").ToString.Trim()
        If (Not dRow.IsNull("FrequencePassage")) Then Me._FrequencePassage = dRow("FrequencePassage").ToString.Trim()
        If (Not dRow.IsNull("SecteurCl")) Then Me._Secteur = dRow("SecteurCl").ToString.Trim()
        If (Not dRow.IsNull("PresenceRobot")) Then Me._PresenceRobot = CType(dRow("PresenceRobot"), Boolean)
        If (Not dRow.IsNull("DatCtle")) Then Me._DtControle = CType(dRow("DatCtle"), Date)
        If (Not dRow.IsNull("TroupNbVP")) Then Me._NbVachesPresentes = CType(dRow("TroupNbVP"), Integer)
        ' Unlike the other text columns, MoisCl is taken without Trim.
        If (Not dRow.IsNull("MoisCl")) Then Me._AnneeMois = dRow("MoisCl").ToString
        If (Not dRow.IsNull("DtFinMois")) Then Me._DtFinMois = CType(dRow("DtFinMois"), Date)

        ' The herd is resolved as of the month-end date; when DtFinMois was null, the default Date
        ' is passed. The steps below dereference _Cheptel.
        Me._Cheptel = Cheptel.Load(Me._NumeroCheptel, Me._DtFinMois)

        Dim catPrestCL As CategoriePrestation = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67), "CLAIT")
        ' The count uses the loaded herd's number, not the raw column value, for the CLAIT
        ' category at month end. For example, a count of 0 gives "F"/"Facture", and a count of 2
        ' gives "P"/"Prélèvement".
        Dim nbAdhesionsPrelAuto As Integer = AdhesionPrelAuto.GetCount(Me._Cheptel.NumeroCheptel, catPrestCL, Me._DtFinMois, True)
        If nbAdhesionsPrelAuto = 0 Then 'adhérent = Facture
            Me._TypeFacture = "F"
            Me._LibelleTypeFacture = "Facture"
        Else 'contrat de PrelevementAuto
            Me._TypeFacture = "P"
            Me._LibelleTypeFacture = "Prélèvement"
        End If

        Dim typeComplement As GestionCheptel.TypeComplementCheptel = GestionCheptel.TypeComplementCheptel.Load("FACL_BAXCO", DalteRioGlobals.ServiceElevage67)
        ' The check uses DateTime.Now rather than DtFinMois, so loading the same month on two
        ' different days can give different flags.
        Me._BallmannExemptCotisationBase = typeComplement.IsComplementActif(Me._Cheptel, DateTime.Now)

        ' Must run after the three measurement fields are filled; the last argument is passed as
        ' False.
        Me._TypeContrat = Elevage.Objets.Belterex.DictionarySpecialized.TypeProtocolePeseeCLDictionary.GetTypeContratCL(Me._ResponsableMesure, Me._NbTraiteObserve, Me._FrequencePassage, False)
    End Sub

    ''' <summary>
    ''' Identifies the entity by the loaded herd's number, not by the raw Cheptel column.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            Return Me.NumeroCheptel.ToString()
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Cheptel à facturer en Contrôle Laitier"
        End Get
    End Property

#End Region

#Region " Code de l'objet [Propriétés] "

    Public ReadOnly Property Tiers() As Tiers
        Get
            ' Exposes the loaded herd typed as Tiers; Nothing if no herd was loaded.
            Return Me._Cheptel
        End Get
    End Property

    Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
        Get
            ' Read from the loaded herd rather than _NumeroCheptel, so it is Nothing whenever
            ' _Cheptel is Nothing.
            If (Me._Cheptel Is Nothing) Then Return Nothing
            Return Me._Cheptel.NumeroCheptel
        End Get
    End Property

    Public ReadOnly Property NomEleveur() As String
        Get
            ' Returns an empty string, not Nothing, when no herd is loaded; Commune does the same.
            If (Me._Cheptel Is Nothing) Then Return String.Empty
            Return Me._Cheptel.Denomination
        End Get
    End Property

    Public ReadOnly Property Commune() As String
        Get
            If (Me._Cheptel Is Nothing) Then Return String.Empty
            Return Me._Cheptel.Commune
        End Get
    End Property

    Public Property NombreVachesPresentes() As Integer
        Get
            Return Me._NbVachesPresentes
        End Get
        Set(ByVal value As Integer)
            ' Values outside 0 to 500 are ignored without error. For example, setting 501 or -1
            ' keeps the previous count.
            If value >= 0 And value <= 500 Then Me._NbVachesPresentes = value
        End Set
    End Property

    Public ReadOnly Property TypeFacture() As String
        Get
            Return Me._TypeFacture
        End Get
    End Property

    Public ReadOnly Property LibelleTypeFacture() As String
        Get
            Return Me._LibelleTypeFacture
        End Get
    End Property

    Public ReadOnly Property TypeContrat() As TypageProtocolePeseeCL
        Get
            Return Me._TypeContrat
        End Get
    End Property

    Public ReadOnly Property DateControle() As Date
        Get
            Return Me._DtControle
        End Get
    End Property

    ''' <summary>
    ''' Shown as text but sorted as a date through SortTypeAttribute.
    ''' </summary>
    <GallaTor.Objets.Core.SortTypeAttribute(GallaTor.Objets.Core.SortType.Date)>
    Public Property LibelleDateControle() As String
        Get
            ' The default Date stands for "no date" and shows as Nothing; any other date uses the
            ' current culture's short date format.
            If (Me._DtControle <> Nothing) Then
                Return Me._DtControle.ToShortDateString
            End If
            Return Nothing
        End Get
        Set(ByVal value As String)
            ' Blank or whitespace input clears the date back to its default.
            If String.IsNullOrWhiteSpace(value) Then
                Me._DtControle = Nothing
                Return
            End If
            Dim dt As Date
            ' Parsing uses the current culture. Text that does not parse leaves the existing date
            ' unchanged, with no error.
            If Date.TryParse(value.Trim(), dt) Then
                Me._DtControle = dt
            End If
        End Set
    End Property

    Public ReadOnly Property SecteurCL() As String
        Get
            Return Me._Secteur
        End Get
    End Property

    Public ReadOnly Property DateFinMois() As Date
        Get
            Return Me._DtFinMois
        End Get
    End Property

    Public ReadOnly Property AnneeMoisFacture() As String
        Get
            Return Me._AnneeMois
        End Get
    End Property

    ''' <summary>
    ''' Not read from the extraction row; set by callers and kept only through serialization.
    ''' </summary>
    Public Property Commentaire() As String

    Public ReadOnly Property NatureControle() As String
        Get
            Return Me._NatureControle
        End Get
    End Property

    Public ReadOnly Property ResponsableMesure() As String
        Get
            Return Me._ResponsableMesure
        End Get
    End Property

    ''' <summary>
    ''' Exposes the NbTraiteObserve column under a code-oriented name.
    ''' </summary>
    Public ReadOnly Property CodeTraiteObserve() As String
        Get
            Return Me._NbTraiteObserve
        End Get
    End Property

    Public ReadOnly Property FrequencePassage() As String
        Get
            Return Me._FrequencePassage
        End Get
    End Property

    Public ReadOnly Property PresenceRobot() As Boolean
        Get
            Return Me._PresenceRobot
        End Get
    End Property

    Public ReadOnly Property BallmannExemptCotisationBase() As Boolean
        Get
            Return Me._BallmannExemptCotisationBase
        End Get
    End Property

#End Region

End Class 'ControleLaitier2008

''' <summary>
''' Collection of extraction rows. Its Load overloads validate the year and prestation, then share
''' one loader that runs the stored procedure.
''' </summary>
<Serializable()> _
Public NotInheritable Class ControleLaitier2008Collection
    Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of ControleLaitier2008)

    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Public Shared Function NewInstance() As ControleLaitier2008Collection
        Return New ControleLaitier2008Collection()
    End Function
    ''' <summary>
    ''' Builds an empty collection, then fills it from an existing sequence through
    ''' InitializeCollection.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of ControleLaitier2008)) As ControleLaitier2008Collection
        Dim ent As ControleLaitier2008Collection = NewInstance()
        ent.InitializeCollection(queryResult)
        Return ent
    End Function

    ''' <summary>
    ''' Null year or prestation throws; departement may be Nothing and then matches every
    ''' department. Runs without a progress handler.
    ''' </summary>
    Public Shared Function Load(ByVal an As GallaTor.Objets.References.Annee, _
                                ByVal prest As Prestation, _
                                ByVal departement As GallaTor.Objets.References.Departement, _
                                ByVal nbMax As Integer, _
                                ByVal periode As String, _
                                ByVal dtFinMois As Date _
                                ) As ControleLaitier2008Collection
        If (an Is Nothing) Then Throw New ArgumentNullException("an")
        If (prest Is Nothing) Then Throw New ArgumentNullException("prest")
        Return LoadDtActif(an, prest, departement, nbMax, periode, dtFinMois, Nothing)
    End Function

    ''' <summary>
    ''' Same checks as the overload above, plus a handler for data-processing events that is passed
    ''' to the loader.
    ''' </summary>
    Public Shared Function Load(ByVal an As GallaTor.Objets.References.Annee, _
                                ByVal prest As Prestation, _
                                ByVal departement As GallaTor.Objets.References.Departement, _
                                ByVal nbMax As Integer, _
                                ByVal periode As String, _
                                ByVal dtFinMois As Date, _
                                ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs) _
                                ) As ControleLaitier2008Collection
        If (an Is Nothing) Then Throw New ArgumentNullException("an")
        If (prest Is Nothing) Then Throw New ArgumentNullException("prest")
        Return LoadDtActif(an, prest, departement, nbMax, periode, dtFinMois, handler)
    End Function

    Private Shared Function LoadDtActif(ByVal an As GallaTor.Objets.References.Annee, _
                                        ByVal prest As Prestation, _
                                        ByVal departement As GallaTor.Objets.References.Departement, _
                                        ByVal nbMax As Integer, _
                                        ByVal periode As String, _
                                        ByVal dtFinMois As Date, _
                                        ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs) _
                                        ) As ControleLaitier2008Collection
        ' Department pattern: DalteRio gives "67%", Haut-Rhin gives "68%", and any other value,
        ' including Nothing, gives "%".
        Dim cDept As String
        If (departement = GallaTor.Objets.References.Departement.DalteRio) Then
            cDept = "67%"
        ElseIf (departement = GallaTor.Objets.References.Departement.Haut_Rhin) Then
            cDept = "68%"
        Else
            cDept = "%"
        End If
        'ouverture de la connexion DataWorker
        Dim w As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
        Dim l As ControleLaitier2008Collection = ControleLaitier2008Collection.NewInstance()
        ' Events are wired before the query so the handler sees its progress, and unwired after
        ' the fill.
        GallaTor.Objets.Core.BaseDataEntityCollection(Of ControleLaitier2008).ConnectDataProcessingEvents(l, w, handler)

        ' @CdAnnee takes the two-digit year. @MoisCl joins the four-digit year with periode; for
        ' example "2008" and "03" give "200803". nbMax goes to @MaxElev.
        Dim dt As System.Data.DataTable = _
        w.GetDataTable(handler, _
            System.Data.CommandType.StoredProcedure, _
            "dbo.sp_extract_cheptel_for_Controle_Laitier_2008", _
            New Microsoft.Data.SqlClient.SqlParameter() { _
            New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", an.Notation2Chiffres), _
            New Microsoft.Data.SqlClient.SqlParameter("@CdPrestation", prest.IdPrestation), _
            New Microsoft.Data.SqlClient.SqlParameter("@Departement", cDept), _
            New Microsoft.Data.SqlClient.SqlParameter("@MaxElev", nbMax), _
            New Microsoft.Data.SqlClient.SqlParameter("@MoisCl", an.Notation4Chiffres & periode), _
            New Microsoft.Data.SqlClient.SqlParameter("@DtFinMois", dtFinMois) _
            } _
            )
        ' A missing data table makes the whole result Nothing rather than an empty collection, so
        ' callers must test for Nothing.
        If (dt Is Nothing) Then
            l = Nothing
        Else
            l.Fill(True, dt)
        End If

        GallaTor.Objets.Core.BaseDataEntityCollection(Of ControleLaitier2008).DisconnectDataProcessingEvents(l, w, handler)
        Return l
    End Function

End Class 'ControleLaitier2008Collection
End Namespace
