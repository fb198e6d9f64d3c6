Imports Lordaren.InterServices.Data
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.Extensions

Namespace Objets
    ''' <summary>
    ''' Facture de paiement d'un titre (via Muse)
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class FacturePaiementMuse : Inherits Facture
        Implements ICopyable(Of FacturePaiementMuse)


        ''' <summary>
        ''' Position in Paiements of the first automatic "T" payment from "MUSE", or -1 when there
        ''' is none. It is an index, so it must be reloaded after any change to the order or content
        ''' of Paiements.
        ''' </summary>
        Private _IdxPaiementTitre As Integer


        ''' <summary>
        ''' Construit une nouvelle facture anonyme, c'est-à-dire non reliée à un client
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
            ' -1 means no title payment, and a new invoice starts with none.
            _IdxPaiementTitre = -1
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

            ' The base data is written first and the index last. InternalDeserializeOwnedData
            ' reads in the same order, so a new field must go at the same place in both.
            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .WriteOptimized(_IdxPaiementTitre)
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
                ' The index is restored as stored, not recomputed, so it is only valid if
                ' Paiements comes back in the same order.
                Me._IdxPaiementTitre = .ReadOptimizedInt32
            End With
        End Sub


        ''' <summary>
        ''' Fait une copie de cet objet
        ''' </summary>
        ''' <returns>Une copie de cet objet</returns>
        ''' <remarks></remarks>
        Public Shadows Function Copy() As FacturePaiementMuse Implements GallaTor.Objets.Core.ICopyable(Of FacturePaiementMuse).Copy
            Return CType(CopyCore(), FacturePaiementMuse)
        End Function

        ''' <summary>
        ''' Remplit cet objet à partir des information contenues dans le DataRow fourni
        ''' </summary>
        ''' <param name="dRow"></param>
        ''' <param name="rowPosition"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.FillEntityFromDataRow(dRow, rowPosition)

            ' Runs after the base fill so the index is computed from the payments just loaded.
            LoadIdxPaiementTitre()
        End Sub

        ''' <summary>
        ''' Obtient le type de l'entité
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Facture pour paiement d'un titre"
            End Get
        End Property

        ''' <summary>
        ''' Indique si cette facture comporte des paiements de titre
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HasPaiementTitre As Boolean
            Get
                Return (Not (_IdxPaiementTitre = -1))
            End Get
        End Property

        ''' <summary>
        ''' False when the invoice has no MUSE title.
        ''' </summary>
        Public ReadOnly Property TitreMuseEstRecent As Boolean
            Get
                If (Me.TitreMuse IsNot Nothing) Then
                    Return Me.TitreMuse.TitreRecent
                End If

                Return False
            End Get
        End Property

        ''' <summary>
        ''' This property and the two below return an empty string when there is no MUSE title.
        ''' </summary>
        Public ReadOnly Property TitreMuseLettrage As String
            Get
                If (Me.TitreMuse IsNot Nothing) Then
                    Return Me.TitreMuse.Lettrage
                End If

                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property TitreMuseLettrageCara As String
            Get
                If (Me.TitreMuse IsNot Nothing) Then
                    Return Me.TitreMuse.LettrageCARA
                End If

                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property TitreMuseLettrageCaia As String
            Get
                If (Me.TitreMuse IsNot Nothing) Then
                    Return Me.TitreMuse.LettrageCAIA
                End If

                Return String.Empty
            End Get
        End Property


        ''' <summary>
        ''' Recherche l'index du paiement de titre dans la liste des paiements de la facture
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadIdxPaiementTitre()
            Dim idxPaiement As Integer = (-1)

            For iPaiement As Integer = 0 To (Me.Paiements.Count - 1)
                Dim p As Paiement = Me.Paiements(iPaiement)

                ' Only the first payment that is type "T", automatic and from "MUSE" is kept.
                ' Later matches are ignored.
                If (((p.CodeTypePaiement = "T") And p.EstAutomatique) And (p.Origine = "MUSE")) Then
                    idxPaiement = iPaiement
                    Exit For
                End If
            Next

            ' Notifications are raised only when the index actually moves. For example, appending
            ' a title payment after two other payments moves it from -1 to 2.
            If (_IdxPaiementTitre <> idxPaiement) Then
                Me.OnPropertyChanging(New String() {"Paiements", "HasPaiementTitre"})
                _IdxPaiementTitre = idxPaiement
                Me.OnPropertyChanged(New String() {"Paiements", "HasPaiementTitre"})
            End If
        End Sub


        Public Sub EnregistrePaiementTitre()
            ' Pays the invoice's all-taxes total.
            EnregistrePaiementTitre(Me.Total.Ttc)
        End Sub

        Public Sub EnregistrePaiementTitre(ByVal montantPaye As Decimal)
            If (Me.HasDiminutions) Then
                ' The discount is stored as an automatic "Z" payment with the opposite sign. For
                ' example, a Diminution.Ttc of 12.50 is stored as -12.50. It is written before the
                ' check below, so it stays even when no title payment follows.
                UpdatePaiement("MUSE", "Z", Me.Diminution.Ttc * (-1), Date.Now)
            End If

            ' Any "SERV" payment without a payment incident ends the method here. No title payment
            ' is recorded and the totals are not recalculated.
            For Each p As Paiement In Me.Paiements
                If (Not p.HasIncidentPaiement And (p.Origine = "SERV")) Then
                    Return
                End If
            Next

            UpdatePaiement("MUSE", "T", montantPaye, Date.Now)
            Me.RecalculTotaux()

            ' Reloaded last, once the payment list and the totals have changed.
            LoadIdxPaiementTitre()
        End Sub

        Public Sub OterPaiementTitre()
            Dim caption As String = "Action interdite sur cette facture (ID:{0})".ToFormatInvariant(Me.IdFacture)

            ' Refused with a message rather than an exception. The caller is not told that nothing
            ' was removed.
            If (_IdxPaiementTitre = -1) Then
                UserMessage.MessageCritical(caption, _
                                            "Il n'est pas possible d'ôter ce paiement de titre car aucun paiement de titre n'est défini !")
                Return
            End If

            If Me.EstReverseAtm Then
                UserMessage.MessageCritical(caption, _
                                            "Il n'est pas possible d'ôter ce paiement car cette facture est reversée à l'ATM !")
                Return
            End If


            ' Déclenchement du processus de mise à jour
            Me.OnPropertyChanging(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementTitre"})

            Dim c As PaiementCollection = Me.Paiements
            ' List change events are held during the removal. The change is announced by the
            ' OnPropertyChanging/OnPropertyChanged pair around this block.
            Dim lockID As Guid = c.LockListChangedEvent()

            Dim delState As Boolean = c.DeleteOnListRemove
            ' DeleteOnListRemove is forced on for this single removal and then put back, so the
            ' collection's previous setting is unchanged afterwards.
            c.DeleteOnListRemove = True

            ' Relies on _IdxPaiementTitre being current. This class reloads it after each change
            ' it makes.
            c.RemoveAt(_IdxPaiementTitre)

            c.DeleteOnListRemove = delState
            c.UnlockListChangedEvent(lockID)

            Me.RecalculTotaux()

            Me.OnPropertyChanged(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementTitre"})

            LoadIdxPaiementTitre()
        End Sub


        Public Sub EnregistreIncidentPaiement( _
                    ByVal dtIncident As Date)

            MajIncidentPaiement(dtIncident)
        End Sub

        Private Sub MajIncidentPaiement(ByVal dtIncident As Date)
            For Each p As Paiement In Me.Paiements
                ' Only "SERV" payments are touched, and only when their state flips. A date is set
                ' on payments without an incident, and DateTime.MinValue clears payments that have
                ' one. An existing incident date is never replaced by a different date.
                If ((p.Origine = "SERV") And _
                    ((Not p.HasIncidentPaiement And (dtIncident <> DateTime.MinValue)) Or _
                      (p.HasIncidentPaiement And (dtIncident = DateTime.MinValue)) _
                    )) Then

                    p.DateConstatIncidentPaiement = dtIncident
                End If
            Next
        End Sub


        Public Sub EvaluerPaiementPrelAuto()
            ' Applies only to type "P" invoices that have a title and a billing request and whose
            ' MUSE title is not recent. Otherwise nothing changes.
            If ((Me.TypeFacture = "P") AndAlso (Me.HasTitre AndAlso (Me.HasDemandeFacturation AndAlso Not Me.TitreMuseEstRecent))) Then
                ' The "SERV" payment is the total plus the discount, dated at the billing
                ' request's settlement date. For example, MontantTotal 100 and Diminution.Ttc 10
                ' give 110. A default settlement date makes UpdatePaiement throw.
                UpdatePaiement("SERV", "P", Me.MontantTotal + Me.Diminution.Ttc, Me.DemandeFacturationDateReglement)
                If (Me.HasDiminutions) Then
                    UpdatePaiement("MUSE", "Z", Me.Diminution.Ttc * (-1), Date.Now)
                End If
                Me.RecalculTotaux()
            End If
        End Sub


        ''' <summary>
        ''' Met à jour (ou ajoute) le paiement dont l'origine a été spécifiée pour le montant spécifié
        ''' </summary>
        ''' <param name="origine"></param>
        ''' <param name="typePaiement"></param>
        ''' <param name="montant"></param>
        ''' <param name="datePaiement"></param>
        ''' <remarks></remarks>
        Private Sub UpdatePaiement(ByVal origine As String, _
                                   ByVal typePaiement As String, _
                                   ByVal montant As Decimal, _
                                   ByVal datePaiement As Date)

            ' For a Date, Nothing is the default value (01/01/0001 00:00). Only that value is
            ' rejected.
            If (datePaiement = Nothing) Then
                Throw New System.ArgumentNullException("datePaiement")
            End If


            For Each p As Paiement In Me.Paiements
                ' Origin plus type identify the payment. Only the first match is handled, and the
                ' method then returns.
                If ((p.Origine = origine) And (p.CodeTypePaiement = typePaiement)) Then
                    ' When the amount is the same, nothing changes, not even the date.
                    If (p.MontantPaye <> montant) Then
                        ' Déclenchement du processus de mise à jour
                        Me.OnPropertyChanging(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementTitre"})

                        p.MontantPaye = montant
                        p.DatePaiement = datePaiement.Date

                        Me.OnPropertyChanged(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementTitre"})
                    End If

                    Return
                End If
            Next

            ' Déclenchement du processus de mise à jour
            Me.OnPropertyChanging(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementTitre"})

            ' Added payments are always automatic, which is what LoadIdxPaiementTitre looks for.
            Dim pa As Paiement = New Paiement
            pa.CodeFacture = Me.IdFacture
            pa.DatePaiement = datePaiement.Date
            pa.CodeTypePaiement = typePaiement
            pa.MontantPaye = montant
            pa.EstAutomatique = True
            pa.Origine = origine

            Me.Paiements.Add(pa)

            Me.OnPropertyChanged(New String() {"Paiements", "DerniereDatePaiement", "TotalPaye", "HasPaiementTitre"})
        End Sub


        ''' <summary>
        ''' Charge la facture de paiement de titre pour l'identifiant de facture indiqué
        ''' </summary>
        ''' <param name="idFacture"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function Load(ByVal idFacture As Integer) As FacturePaiementMuse

            ' A zero or negative ID returns Nothing without reading the database.
            If (idFacture <= 0) Then
                Return Nothing
            End If

            ' Declare the return variable of the function.
            Dim result As FacturePaiementMuse


            ' Lecture des informations de la facture
            Dim dr As DataRow = Facture.ReadData(idFacture)

            ' Vérification si trouvé
            If (dr Is Nothing) Then
                result = Nothing
            Else
                ' Instanciation de la facture
                result = New FacturePaiementMuse(dr, 1)
            End If

            Return result
        End Function

    End Class

End Namespace
