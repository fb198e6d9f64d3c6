' Holds the AttenteFacturation entries awaiting invoicing and loads them from SQL Server stored
' procedures, either for one year, organisme and invoice type, or for entries tied to years before
' a given one. Every public Load and LoadOldElements overload funnels into one of two private
' workers. Each worker validates its arguments, creates a data worker and wires the optional
' progress handler to it and to the new collection. It then runs the procedure, fills the
' collection from the returned table and unwires the handler. The two aggregate properties walk
' the loaded entries to gather or count the invoices each entry has selected.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Objets
    ''' <summary>
    ''' All state lives in the base collection, so the serialization constructor and GetObjectData
    ''' only forward to it.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AttenteFacturationCollection
        Inherits BaseDataEntityCollection(Of AttenteFacturation)
        ''' <summary>
        ''' Private so that instances come only from the NewInstance factories or the Load methods.
        ''' </summary>
        Private Sub New()
        End Sub

        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public ReadOnly Property FacturesSelected As FactureCollection
            Get
                ' An empty collection yields a fresh empty FactureCollection, never Nothing, so
                ' callers can iterate the result without a null check.
                If Items.Count = 0 Then Return FactureCollection.NewInstance()

                Dim rslt As FactureCollection = FactureCollection.NewInstance()
                ' Each entry's selected invoices are appended in entry order. For three entries
                ' with 2, 0 and 1 selected invoices, the result holds 3 invoices, and the entry
                ' with none is skipped by the Count check.
                For Each etat As AttenteFacturation In Items
                    If etat.Factures.SelectedItems.Count > 0 Then
                        rslt.AddRange(etat.Factures.SelectedItems)
                    End If
                Next
                Return rslt
            End Get
        End Property

        Public ReadOnly Property NombreFacturesSelected As Integer
            Get
                If Items.Count = 0 Then Return 0

                Dim rslt As Integer = 0
                For Each etat As AttenteFacturation In Items
                    ' Sums each entry's own count rather than counting FacturesSelected, so no
                    ' intermediate collection is built. For entries with 2, 0 and 1 selected, the
                    ' result is 3.
                    rslt += etat.NombreFacturesSelected
                Next
                Return rslt
            End Get
        End Property

        Public Shared Function NewInstance() As AttenteFacturationCollection
            Return New AttenteFacturationCollection()
        End Function

        ''' <summary>
        ''' Builds a collection from an existing sequence, such as a query over another collection,
        ''' without touching the database.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As System.Collections.Generic.IEnumerable(Of AttenteFacturation)) As AttenteFacturationCollection
            Dim rslt As AttenteFacturationCollection = NewInstance()
            rslt.InitializeCollection(queryResult)
            Return rslt
        End Function

        ''' <summary>
        ''' Overloads without a handler pass Nothing, so no progress events are wired to the load.
        ''' </summary>
        Public Shared Function Load(an As Annee, typeFact As String, orga As Organisme) As AttenteFacturationCollection
            Return LoadAnneeTypeOrga(an, typeFact, orga, Nothing)
        End Function

        Public Shared Function Load(an As Annee, typeFact As String, orga As Organisme, handler As EventHandler(Of DataProcessingEventArgs)) As AttenteFacturationCollection
            Return LoadAnneeTypeOrga(an, typeFact, orga, handler)
        End Function

        Public Shared Function LoadOldElements(anneeActuelle As Annee, orga As Organisme) As AttenteFacturationCollection
            Return InternalLoadOldElements(anneeActuelle, orga, "%", Nothing)
        End Function

        Public Shared Function LoadOldElements(anneeActuelle As Annee, orga As Organisme, handler As EventHandler(Of DataProcessingEventArgs)) As AttenteFacturationCollection
            Return InternalLoadOldElements(anneeActuelle, orga, "%", handler)
        End Function

        Public Shared Function LoadOldElements(anneeActuelle As Annee, orga As Organisme, typeFact As String) As AttenteFacturationCollection
            Return InternalLoadOldElements(anneeActuelle, orga, typeFact, Nothing)
        End Function

        Public Shared Function LoadOldElements(anneeActuelle As Annee, orga As Organisme, typeFact As String, handler As EventHandler(Of DataProcessingEventArgs)) As AttenteFacturationCollection
            Return InternalLoadOldElements(anneeActuelle, orga, typeFact, handler)
        End Function

#Region " WorkProcedures "
        Private Shared Function LoadAnneeTypeOrga(an As Annee, typeFact As String, orga As Organisme, handler As EventHandler(Of DataProcessingEventArgs)) As AttenteFacturationCollection
            ' Arguments are checked before any data worker exists, so a null argument fails
            ' without reaching the database. typeFact is only checked for Nothing, so an empty
            ' string is passed through unchanged.
            If an Is Nothing Then Throw New ArgumentNullException("an")
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If typeFact Is Nothing Then Throw New ArgumentNullException("typeFact")

            Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim rslt As AttenteFacturationCollection = NewInstance()
            ' The handler is connected before the query runs, so events raised while the table is
            ' read and filled reach the caller.
            ConnectDataProcessingEvents(rslt, dw, handler)

            ' The year is sent in two forms, its two-digit notation and its last day, and the
            ' procedure receives both.
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_ElementsAFacturerParPrestationPourAnneeOrganismeType",
                                                      New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme),
                                                      New Microsoft.Data.SqlClient.SqlParameter("@TypeFacture", typeFact),
                                                      New Microsoft.Data.SqlClient.SqlParameter("@Annee", an.Notation2Chiffres),
                                                      New Microsoft.Data.SqlClient.SqlParameter("@DtFinAnnee", an.DernierJour))
            ' A Nothing table makes the method return Nothing rather than an empty collection.
            ' Callers must therefore tell a failed read apart from an empty result.
            If dt Is Nothing Then
                rslt = Nothing
            Else
                rslt.Fill(True, dt)
            End If

            ' Runs on both paths, after filling, so the handler stays attached only for the
            ' duration of this load.
            DisconnectDataProcessingEvents(rslt, dw, handler)
            Return rslt
        End Function

        Private Shared Function InternalLoadOldElements(anneeActuelle As Annee, orga As Organisme, typeFact As String, handler As EventHandler(Of DataProcessingEventArgs)) As AttenteFacturationCollection
            If anneeActuelle Is Nothing Then Throw New ArgumentNullException("anneeActuelle")
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If typeFact Is Nothing Then Throw New ArgumentNullException("typeFact")

            Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim rslt As AttenteFacturationCollection = NewInstance()
            ConnectDataProcessingEvents(rslt, dw, handler)

            ' Same steps as LoadAnneeTypeOrga with a different procedure. The date parameter is
            ' the last day of the year one below anneeActuelle, while @AnneeActuelle still carries
            ' the current year's two-digit notation.
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_ElementsAFacturerFindOld",
                                                      New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme),
                                                      New Microsoft.Data.SqlClient.SqlParameter("@TypeFacture", typeFact),
                                                      New Microsoft.Data.SqlClient.SqlParameter("@AnneeActuelle", anneeActuelle.Notation2Chiffres),
                                                      New Microsoft.Data.SqlClient.SqlParameter("@DtFinAnneeAvant", (anneeActuelle - 1).DernierJour))
            ' As in LoadAnneeTypeOrga, a Nothing table turns the result into Nothing instead of an
            ' empty collection.
            If dt Is Nothing Then
                rslt = Nothing
            Else
                rslt.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(rslt, dw, handler)
            Return rslt
        End Function
#End Region
    End Class
End Namespace
