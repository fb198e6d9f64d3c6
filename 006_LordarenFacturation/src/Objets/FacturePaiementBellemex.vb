Imports Lordaren.InterServices.Data
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.Extensions


Namespace Objets
    ''' <summary>
    ''' Facture de paiement (BELLEMEX)
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class FacturePaiementBellemex : Inherits Facture
        Implements ICopyable(Of FacturePaiementBellemex)

#Region " Données membres "

        ''' <summary>
        ''' Position in Paiements of the first automatic "T" payment from "OCTA", or -1 when there
        ''' is none. It must be reloaded after any change to Paiements.
        ''' </summary>
        Private _IdxPaiementBellemex As Integer

#End Region


#Region " Constructeurs "

        ''' <summary>
        ''' Construit une nouvelle facture anonyme, c'est-à-dire non reliée à un client
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
            ' -1 means no BELLEMEX payment.
            _IdxPaiementBellemex = -1
        End Sub

        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' This is the special constructor for deserialization, invoqued by the .NET runtime
        ''' </summary>
        ''' <param name="info">A SerializationInfo containing the serialized object data</param>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub


        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Sérialisation "

        ''' <summary>
        ''' Sérialise les données internes de cet objet
        ''' </summary>
        ''' <param name="writer">Writer to use to store data</param>
        ''' <param name="context">Current serialization context, if any</param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then
                Throw (New System.ArgumentNullException("writer"))
            End If

            ' Base data first, index last. InternalDeserializeOwnedData must read in the same
            ' order.
            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .WriteOptimized(_IdxPaiementBellemex)
            End With
        End Sub


        ''' <summary>
        ''' Lit depuis le sérialiseur les données et les affecte à membres de l'objet
        ''' </summary>
        ''' <param name="reader">Reader to use to retrieve data</param>
        ''' <param name="context">Current serialization context, if any</param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then
                Throw (New System.ArgumentNullException("reader"))
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' The stored index is trusted as is, so Paiements must come back in the same
                ' order.
                Me._IdxPaiementBellemex = .ReadOptimizedInt32
            End With
        End Sub


        ''' <summary>
        ''' Fait une copie de cet objet
        ''' </summary>
        ''' <returns>Une copie de cet objet</returns>
        ''' <remarks></remarks>
        Public Shadows Function Copy() As FacturePaiementBellemex Implements GallaTor.Objets.Core.ICopyable(Of FacturePaiementBellemex).Copy
            Return CType(CopyCore(), FacturePaiementBellemex)
        End Function

#End Region


        ''' <summary>
        ''' Remplit cet objet à partir des information contenues dans le DataRow fourni
        ''' </summary>
        ''' <param name="dRow"></param>
        ''' <param name="rowPosition"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.FillEntityFromDataRow(dRow, rowPosition)

            ' Computed from the payments just loaded by the base fill.
            LoadIdxPaiementBellemex()
        End Sub

        ''' <summary>
        ''' Obtient le type de l'entité
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Facture pour paiement (BELLEMEX)"
            End Get
        End Property

        ''' <summary>
        ''' Indique si cette facture comporte un paiement de titre
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HasPaiementBellemex As Boolean
            Get
                Return (Not (_IdxPaiementBellemex = -1))
            End Get
        End Property

        ''' <summary>
        ''' Obtient la clé de retour Octa pour cette facture
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FactureCleRDO As String
            Get
                If Me.ArticlesHasCleRdoBellemex Then
                    ' Only the first article's key is used.
                    Return Me.Articles(0).BellemexCleRdo
                Else
                    Return String.Empty
                End If
            End Get
        End Property


        ''' <summary>
        ''' Recherche l'index du paiement de titre dans la liste des paiements de la facture
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadIdxPaiementBellemex()
            Dim idxPaiement As Integer = (-1)

            For iPaiement As Integer = 0 To (Me.Paiements.Count - 1)
                Dim p As Paiement = Me.Paiements(iPaiement)

                ' The first match wins. Later "OCTA" title payments are ignored.
                If (((p.CodeTypePaiement = "T") And p.EstAutomatique) And (p.Origine = "OCTA")) Then
                    idxPaiement = iPaiement
                    Exit For
                End If
            Next

            ' Notifications fire only when the index changes.
            If (_IdxPaiementBellemex <> idxPaiement) Then
                Me.OnPropertyChanging(New String() {"Paiements", "HasPaiementBellemex"})
                _IdxPaiementBellemex = idxPaiement
                Me.OnPropertyChanged(New String() {"Paiements", "HasPaiementBellemex"})
            End If
        End Sub


        ''' <summary>
        ''' Enregistre un paiement de titre pour le montant exact de la facture
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub EnregistrePaiementBellemex()
            EnregistrePaiementBellemex(Me.Total.Ttc)
        End Sub

        ''' <summary>
        ''' Enregistre un paiement de titre pour le montant spécifié
        ''' </summary>
        ''' <param name="montantPaye"></param>
        ''' <remarks></remarks>
        Public Sub EnregistrePaiementBellemex(ByVal montantPaye As Decimal)
            If (Me.HasDiminutions) Then
                ' The discount becomes an automatic "Z" payment with the opposite sign, for
                ' example 12.50 is stored as -12.50. It is recorded before the check below, so it
                ' stays even when the method returns early.
                UpdatePaiement("OCTA", "Z", Me.Diminution.Ttc * (-1), Date.Now)
            End If

            For Each p As Paiement In Me.Paiements
                ' A "SERV" payment without an incident stops the method. No "OCTA" payment is
                ' recorded, but the totals are recalculated to include the discount payment.
                If (Not p.HasIncidentPaiement And (p.Origine = "SERV")) Then
                    Me.RecalculTotaux()
                    Return
                End If
            Next

            UpdatePaiement("OCTA", "T", montantPaye, Date.Now)
            Me.RecalculTotaux()

            ' Reloaded after the list and the totals change.
            LoadIdxPaiementBellemex()
        End Sub

        ''' <summary>
        ''' Supprime le paiement de titre
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub OterPaiementBellemex()
            Dim caption As String = "Action interdite sur cette facture (ID:{0})".ToFormatInvariant(Me.IdFacture)

            ' Refused with a message and no exception. The caller is not told that nothing was
            ' removed.
            If (_IdxPaiementBellemex = -1) Then
                UserMessage.MessageCritical(caption, _
                                            "Il n'est pas possible d'ôter ce paiement de titre car aucun paiement de titre n'est défini !")
                Return
            End If

            ' An invoice paid back to the ATM keeps its payment.
            If Me.EstReverseAtm Then
                UserMessage.MessageCritical(caption, _
                                            "Il n'est pas possible d'ôter ce paiement car cette facture est reversée à l'ATM !")
                Return
            End If


            ' Déclenchement du processus de mise à jour
            Me.OnPropertyChanging(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementBellemex"})

            Dim c As PaiementCollection = Me.Paiements
            ' List change events are held during the removal, and the surrounding property events
            ' announce the change.
            Dim lockID As Guid = c.LockListChangedEvent()

            Dim delState As Boolean = c.DeleteOnListRemove
            ' Forced on for this single removal, then restored to the previous setting.
            c.DeleteOnListRemove = True

            ' Depends on _IdxPaiementBellemex being current.
            c.RemoveAt(_IdxPaiementBellemex)

            c.DeleteOnListRemove = delState
            c.UnlockListChangedEvent(lockID)

            Me.RecalculTotaux()

            Me.OnPropertyChanged(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementBellemex"})

            LoadIdxPaiementBellemex()
        End Sub

        ''' <summary>
        ''' Enregistre le constat de l'incident de paiement pour la date communiquée
        ''' </summary>
        ''' <param name="dtIncident">Spécifiez DateTime.MinValue pour effacer la date d'incident de paiement</param>
        ''' <remarks></remarks>
        Public Sub EnregistreIncidentPaiement( _
                    ByVal dtIncident As Date)

            MajIncidentPaiement(dtIncident)
        End Sub

        Private Sub MajIncidentPaiement(ByVal dtIncident As Date)
            For Each p As Paiement In Me.Paiements
                ' Only "SERV" payments change, and only when their state flips. An existing
                ' incident date is not replaced by another date.
                If ((p.Origine = "SERV") And _
                    ((Not p.HasIncidentPaiement And (dtIncident <> DateTime.MinValue)) Or _
                      (p.HasIncidentPaiement And (dtIncident = DateTime.MinValue)) _
                    )) Then

                    p.DateConstatIncidentPaiement = dtIncident
                End If
            Next
        End Sub


        ''' <summary>
        ''' Met à jour (ou ajoute) le paiement dont l'origine a été spécifiée pour le montant spécifié
        ''' </summary>
        ''' <param name="origine"></param>
        ''' <param name="typePaiement"></param>
        ''' <param name="montant"></param>
        ''' <param name="datePaiement"></param>
        ''' <remarks></remarks>
        Private Sub UpdatePaiement( _
                                   ByVal origine As String, _
                                   ByVal typePaiement As String, _
                                   ByVal montant As Decimal, _
                                   ByVal datePaiement As Date)

            ' Nothing for a Date is 01/01/0001 00:00, so only that default value is rejected.
            If (datePaiement = Nothing) Then
                Throw New System.ArgumentNullException("datePaiement")
            End If


            For Each p As Paiement In Me.Paiements
                ' Only the first payment with this origin and type is handled.
                If ((p.Origine = origine) And (p.CodeTypePaiement = typePaiement)) Then
                    ' When the amount is the same, the date is left as it is too.
                    If (p.MontantPaye <> montant) Then
                        ' Déclenchement du processus de mise à jour
                        Me.OnPropertyChanging(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementBellemex"})

                        p.MontantPaye = montant
                        ' Keeps the date only and drops the time of day.
                        p.DatePaiement = datePaiement.Date

                        Me.OnPropertyChanged(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementBellemex"})
                    End If

                    Return
                End If
            Next

            ' Déclenchement du processus de mise à jour
            Me.OnPropertyChanging(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementBellemex"})

            ' Added payments are always automatic, which is what LoadIdxPaiementBellemex looks for.
            Dim pa As Paiement = New Paiement
            pa.CodeFacture = Me.IdFacture
            pa.DatePaiement = datePaiement.Date
            pa.CodeTypePaiement = typePaiement
            pa.MontantPaye = montant
            pa.EstAutomatique = True
            pa.Origine = origine

            Me.Paiements.Add(pa)

            Me.OnPropertyChanged(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementBellemex"})
        End Sub


        ''' <summary>
        ''' Charge la facture de paiement de titre pour l'identifiant de facture indiqué
        ''' </summary>
        ''' <param name="idFacture"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function Load(ByVal idFacture As Integer) As FacturePaiementBellemex

            ' A zero or negative ID returns Nothing without a database read.
            If (idFacture <= 0) Then
                Return Nothing
            End If

            ' Declare the return variable of the function.
            Dim result As FacturePaiementBellemex = Nothing


            ' Lecture des informations de la facture
            Dim dr As DataRow = Facture.ReadData(idFacture)

            ' Vérification si trouvé
            If (dr Is Nothing) Then
                result = Nothing
            Else
                ' Instanciation de la facture
                result = New FacturePaiementBellemex(dr, 1)
            End If

            Return result
        End Function

    End Class

End Namespace
