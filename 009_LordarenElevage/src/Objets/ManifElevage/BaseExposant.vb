' Models an abstract, serializable exhibitor at an event: it holds the keeper's herd identifier
' and a SimpleAdresse, and exposes that address through ISimpleAdresse. Data enters in three ways:
' from a DataRow through FillEntityFromDataRow, from the fast serializer through
' InternalDeserializeOwnedData, or through the public setters. The inner address is the state that
' every address member reads and writes. The setters wrap each change between OnPropertyChanging
' and OnPropertyChanged, naming the properties derived from the changed value. Owned data is
' written as the address and then the identifier, and must be read back in that same order.
Imports System.Runtime.Serialization
Imports System.Security

Imports GallaTor.Clone
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core

Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.InterServices.Objets

Namespace Objets.ManifElevage

    ''' <summary>
    ''' Exposant intervenant dans une manifestation
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseExposant
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of BaseExposant)
        Implements ISimpleAdresse

#Region " Attributs privees "

        ''' <summary>
        ''' Extension "Adresse"
        ''' </summary>
        Private _MyAdresse As SimpleAdresse

        ''' <summary>
        ''' Numéro de cheptel du détenteur de l'animal
        ''' </summary>
        Private _NumeroChepDet As IdentifiantTiers

#End Region

#Region " Constructeurs et initialiseurs "

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur dans le cas d'une nouvelle dataEntity ou d'un Clonage
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            ' Creates an empty address so the ISimpleAdresse getters have an object to read from
            ' on a new entity or a clone.
            Me._MyAdresse = New SimpleAdresse
        End Sub

        ''' <summary>
        ''' Constructeur d'une DataEntity à partir d'une DataRow issue d'un DataTable typé correspondant
        ''' </summary>
        ''' <param name="dRow">Datarow</param>
        ''' <param name="rowPosition">Position de la ligne dans le DataTable (débute a zéro)</param>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Unlike the parameterless constructor, this one does not create _MyAdresse itself;
            ' FillEntityFromDataRow is the member that assigns a fresh address from a row.
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur de désérialization
        ''' </summary>
        ''' <param name="info">Informations de sérialisation</param>
        ''' <param name="context">Contexte de désérialization</param>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' No field of this class is read here; _MyAdresse and _NumeroChepDet are restored by
            ' InternalDeserializeOwnedData from a SerializationReader.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Serialization de l'entité
        ''' </summary>
        ''' <param name="info">Informations de sérialisation</param>
        ''' <param name="context">Contexte de désérialization</param>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Adds nothing beyond the base data, so the address and identifier travel only through
            ' the owned-data methods below.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Bloc de sérialization / déserialization "

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            ' Checks the writer before any base data is written, so a null writer leaves nothing
            ' half-written.
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            ' The base data comes first, then the address, then the identifier.
            ' InternalDeserializeOwnedData reads in exactly this order, so any added field must be
            ' appended to both methods at the same position.
            writer.WriteObject(Me._MyAdresse)
            writer.WriteObject(Me._NumeroChepDet)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' ReadObject returns Object. If the stream order does not match the write order,
                ' CType fails with an InvalidCastException. A null that was written comes back as
                ' Nothing, so an absent identifier round-trips.
                Me._MyAdresse = CType(.ReadObject(), SimpleAdresse)
                Me._NumeroChepDet = CType(.ReadObject(), IdentifiantTiers)
            End With
        End Sub

#End Region

        ''' <summary>
        ''' Copie de l'objet
        ''' </summary>
        Public Function Copy() As BaseExposant Implements ICopyable(Of BaseExposant).Copy
            ' The base performs the copy. Since this class is abstract, the object returned is the
            ' concrete subclass, cast to the base type ICopyable expects.
            Return CType(MyBase.CopyCore(), BaseExposant)
        End Function

        ''' <summary>
        ''' Remplit l'objet à partir d'une ligne de la table
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Throws before any field is touched, so a null row leaves the entity unchanged.
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' A new address replaces any previous one, so a refill also clears telephone, fax,
            ' mail and contact, which the row does not carry.
            Me._MyAdresse = New SimpleAdresse
            ' An identifier is built only when both CpChepDet and NumChepDet are non-null. For
            ' example, a null CpChepDet with NumChepDet set gives Nothing. The non-short-circuit
            ' And evaluates both IsNull checks in every case.
            Me._NumeroChepDet = If((Not dRow.IsNull("CpChepDet") And Not dRow.IsNull("NumChepDet")), New IdentifiantCheptel(dRow.Item("CpChepDet").ToString, dRow.Item("NumChepDet").ToString), Nothing)

            ' The row has no civility column, so civility is always reset to empty. These calls go
            ' straight to _MyAdresse rather than through the class's Set methods, so filling
            ' raises no change notifications.
            Me._MyAdresse.SetCivil(String.Empty)

            ' Each null column below becomes String.Empty, so the address never holds DBNull.
            ' AdresseChepDetComplete then treats such a field as missing.
            If Not (dRow.IsNull("NomChepDet")) Then
                Me._MyAdresse.SetNom(dRow.Item("NomChepDet").ToString)
            Else
                Me._MyAdresse.SetNom(String.Empty)
            End If

            If Not dRow.IsNull("Adr1ChepDet") Then
                Me._MyAdresse.SetAdresse1(dRow.Item("Adr1ChepDet").ToString)
            Else
                Me._MyAdresse.SetAdresse1(String.Empty)
            End If

            If Not (dRow.IsNull("Adr2ChepDet")) Then
                Me._MyAdresse.SetAdresse2(dRow.Item("Adr2ChepDet").ToString)
            Else
                Me._MyAdresse.SetAdresse2(String.Empty)
            End If

            If Not dRow.IsNull("CPostChepDet") Then
                Me._MyAdresse.SetCPostal(dRow.Item("CPostChepDet").ToString)
            Else
                Me._MyAdresse.SetCPostal(String.Empty)
            End If

            If Not dRow.IsNull("VilleChepDet") Then
                Me._MyAdresse.SetCommune(dRow.Item("VilleChepDet").ToString)
            Else
                Me._MyAdresse.SetCommune(String.Empty)
            End If
        End Sub

#End Region

#Region " IEntiteMetier "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Returns an empty string when no identifier is held, rather than failing on
                ' Nothing.
                Return If(Me._NumeroChepDet Is Nothing, String.Empty, Me._NumeroChepDet.ToString)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Exposant à une manifestation"
            End Get
        End Property

#End Region

#Region " Implémentation de l'interface ISimpleAdresse "

        ''' <summary>
        ''' The getters in this region pass the inner address's values through unchanged. Only Nom,
        ''' NomComplet, the two full formatted addresses and NomContact remove asterisks.
        ''' </summary>
        Public ReadOnly Property Civilite() As String Implements ISimpleAdresse.Civilite
            Get
                Return Me._MyAdresse.Civilite
            End Get
        End Property

        Public ReadOnly Property Nom() As String Implements ISimpleAdresse.Nom
            Get
                ' Every "*" is removed from the stored name, so "DUPONT*" is returned as "DUPONT".
                ' NomCheptelDetenteur, by contrast, returns the stored name unchanged.
                Return Me._MyAdresse.Nom.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property NomComplet() As String Implements ISimpleAdresse.NomComplet
            Get
                Return Me._MyAdresse.NomComplet.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property Adresse1() As String Implements ISimpleAdresse.Adresse1
            Get
                Return Me._MyAdresse.Adresse1
            End Get
        End Property

        Public ReadOnly Property Adresse2() As String Implements ISimpleAdresse.Adresse2
            Get
                Return Me._MyAdresse.Adresse2
            End Get
        End Property

        Public ReadOnly Property CodePostal() As String Implements ISimpleAdresse.CodePostal
            Get
                Return Me._MyAdresse.CodePostal
            End Get
        End Property

        Public ReadOnly Property Commune() As String Implements ISimpleAdresse.Commune
            Get
                Return Me._MyAdresse.Commune
            End Get
        End Property

        Public ReadOnly Property CodePostalCommuneComplet() As String Implements ISimpleAdresse.CodePostalCommuneComplet
            Get
                Return Me._MyAdresse.CodePostalCommuneComplet
            End Get
        End Property

        Public ReadOnly Property Telephone1() As String Implements ISimpleAdresse.Telephone1
            Get
                Return Me._MyAdresse.Telephone1
            End Get
        End Property

        Public ReadOnly Property Telephone1Formatted() As String Implements ISimpleAdresse.Telephone1Formatted
            Get
                Return Me._MyAdresse.Telephone1Formatted
            End Get
        End Property

        Public ReadOnly Property Telephone2() As String Implements ISimpleAdresse.Telephone2
            Get
                Return Me._MyAdresse.Telephone2
            End Get
        End Property

        Public ReadOnly Property Telephone2Formatted() As String Implements ISimpleAdresse.Telephone2Formatted
            Get
                Return Me._MyAdresse.Telephone2Formatted
            End Get
        End Property

        Public ReadOnly Property Fax() As String Implements ISimpleAdresse.Fax
            Get
                Return Me._MyAdresse.Fax
            End Get
        End Property

        Public ReadOnly Property FaxFormatted() As String Implements ISimpleAdresse.FaxFormatted
            Get
                Return Me._MyAdresse.FaxFormatted
            End Get
        End Property

        Public ReadOnly Property Mail() As String Implements ISimpleAdresse.Mail
            Get
                Return Me._MyAdresse.Mail
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteFormatted() As String Implements ISimpleAdresse.AdresseCompleteFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteFormatted.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteTelFaxFormatted() As String Implements ISimpleAdresse.AdresseCompleteTelFaxFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteTelFaxFormatted.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property NomContact() As String Implements ISimpleAdresse.NomContact
            Get
                Return Me._MyAdresse.NomContact.Replace("*", "")
            End Get
        End Property

        Public Function CompareAdresse(ByVal otherAdresse As ISimpleAdresse) As Boolean Implements ISimpleAdresse.CompareAdresse
            ' The comparison is done by the inner address on its stored values, not on the
            ' asterisk-free strings these getters return.
            Return Me._MyAdresse.CompareAdresse(otherAdresse)
        End Function

        Public Function ToAdresse() As Adresse Implements ISimpleAdresse.ToAdresse
            ' Conversion is delegated, so the Adresse produced comes from stored values, asterisks
            ' included.
            Return Me._MyAdresse.ToAdresse
        End Function

        Public Function ToAdresse(ByVal pays As String) As Adresse Implements ISimpleAdresse.ToAdresse
            Return Me._MyAdresse.ToAdresse(pays)
        End Function

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Gives subclasses the same address instance, not a copy. Changes made through it raise no
        ''' change notifications.
        ''' </summary>
        Protected ReadOnly Property InnerAdresse() As SimpleAdresse
            Get
                Return Me._MyAdresse
            End Get
        End Property

        ''' <summary>
        ''' Numéro de tiers du détenteur de l'animal
        ''' </summary>
        Public Property NumeroTiersDetenteur() As IdentifiantTiers
            Get
                Return Me._NumeroChepDet
            End Get
            Set(ByVal value As IdentifiantTiers)
                ' Object.Equals handles Nothing on either side and value equality, so assigning an
                ' equal identifier raises no events.
                If (Object.Equals(Me._NumeroChepDet, value)) Then Return
                ' NumeroCheptelDetenteur is announced as well because it is computed from this
                ' same field.
                Me.OnPropertyChanging("NumeroTiersDetenteur", "NumeroCheptelDetenteur")
                Me._NumeroChepDet = value
                Me.OnPropertyChanged("NumeroTiersDetenteur", "NumeroCheptelDetenteur")
            End Set
        End Property

        ''' <summary>
        ''' Numéro de cheptel du détenteur de l'animal
        ''' </summary>
        Public ReadOnly Property NumeroCheptelDetenteur() As IdentifiantCheptel
            Get
                ' Returns Nothing when no identifier is held or when IsValid is false. Otherwise
                ' each read builds a new IdentifiantCheptel from the stored identifier, so two
                ' reads never return the same instance.
                If (Me._NumeroChepDet Is Nothing OrElse Not Me._NumeroChepDet.IsValid) Then
                    Return Nothing
                Else
                    Return New IdentifiantCheptel(Me._NumeroChepDet)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Nom du cheptel du détenteur de l'animal
        ''' </summary>
        Public Property NomCheptelDetenteur() As String
            Get
                Return Me._MyAdresse.Nom
            End Get
            Set(ByVal value As String)
                ' Compares against the stored name, asterisks included, so "DUPONT" differs from a
                ' stored "DUPONT*" and is written. SetNom raises its own Nom, NomComplet and
                ' AdresseCompleteFormatted events, nested inside the NomCheptelDetenteur pair.
                If (Object.Equals(Me._MyAdresse.Nom, value)) Then Return
                Me.OnPropertyChanging("NomCheptelDetenteur")
                Me.SetNom(value)
                Me.OnPropertyChanged("NomCheptelDetenteur")
            End Set
        End Property

        ''' <summary>
        ''' Adresse du detenteur (premiere ligne)
        ''' </summary>
        Public Property Adr1CheptelDetenteur() As String
            Get
                Return Me._MyAdresse.Adresse1
            End Get
            Set(ByVal value As String)
                ' Like the other detail setters, it returns before any event when the value is
                ' unchanged. It then goes through SetAdresse1, so the Adresse1 and
                ' formatted-address events also fire.
                If (Object.Equals(Me._MyAdresse.Adresse1, value)) Then Return
                Me.OnPropertyChanging("Adr1CheptelDetenteur")
                Me.SetAdresse1(value)
                Me.OnPropertyChanged("Adr1CheptelDetenteur")
            End Set
        End Property

        ''' <summary>
        ''' Adresse du detenteur (deuxieme ligne)
        ''' </summary>
        Public Property Adr2CheptelDetenteur() As String
            Get
                Return Me._MyAdresse.Adresse2
            End Get
            Set(ByVal value As String)
                If (Object.Equals(Me._MyAdresse.Adresse2, value)) Then Return
                Me.OnPropertyChanging("Adr2CheptelDetenteur")
                Me.SetAdresse2(value)
                Me.OnPropertyChanged("Adr2CheptelDetenteur")
            End Set
        End Property

        ''' <summary>
        ''' Code postal du détenteur
        ''' </summary>
        Public Property CodePostalCheptelDetenteur() As String
            Get
                Return Me._MyAdresse.CodePostal
            End Get
            Set(ByVal value As String)
                ' SetCPostal also announces CodePostalCommuneComplet, which combines postal code
                ' and commune.
                If (Object.Equals(Me._MyAdresse.CodePostal, value)) Then Return
                Me.OnPropertyChanging("CodePostalCheptelDetenteur")
                Me.SetCPostal(value)
                Me.OnPropertyChanged("CodePostalCheptelDetenteur")
            End Set
        End Property

        ''' <summary>
        ''' Ville du detenteur
        ''' </summary>
        Public Property VilleCheptelDetenteur() As String
            Get
                Return Me._MyAdresse.Commune
            End Get
            Set(ByVal value As String)
                If (Object.Equals(Me._MyAdresse.Commune, value)) Then Return
                Me.OnPropertyChanging("VilleCheptelDetenteur")
                Me.SetCommune(value)
                Me.OnPropertyChanged("VilleCheptelDetenteur")
            End Set
        End Property

        ''' <summary>
        ''' Spécifie si l'adresse est valable
        ''' </summary>
        Public ReadOnly Property AdresseChepDetComplete() As Boolean
            Get
                ' Only name, postal code and city are required; both address lines may be empty.
                ' For example, name "MARTIN", postal code "" and city "LYON" gives False. The name
                ' is read unstripped, so a stored "*" counts as present.
                Dim ok As Boolean = True
                If (String.IsNullOrEmpty(Me.NomCheptelDetenteur)) Then ok = False
                If (String.IsNullOrEmpty(Me.CodePostalCheptelDetenteur)) Then ok = False
                If (String.IsNullOrEmpty(Me.VilleCheptelDetenteur)) Then ok = False
                Return ok
            End Get
        End Property

#End Region

#Region " Méthodes "

        Protected Overloads Sub SetCivil(ByVal civil As String)
            ' Announces the properties computed from civility before and after the change, so
            ' listeners see the old and then the new full name and formatted address.
            Me.OnPropertyChanging("Civilite", "NomComplet", "AdresseCompleteFormatted")
            Me._MyAdresse.SetCivil(civil)
            Me.OnPropertyChanged("Civilite", "NomComplet", "AdresseCompleteFormatted")
        End Sub

        Protected Overloads Sub SetNom(ByVal nom As String)
            ' Nom, NomComplet and AdresseCompleteFormatted are all derived from the name, so all
            ' three are announced.
            Me.OnPropertyChanging("Nom", "NomComplet", "AdresseCompleteFormatted")
            Me._MyAdresse.SetNom(nom)
            Me.OnPropertyChanged("Nom", "NomComplet", "AdresseCompleteFormatted")
        End Sub

        Public Sub SetAdresse1(ByVal adresse1 As String)
            ' The address lines only feed AdresseCompleteFormatted among the derived values listed
            ' here.
            Me.OnPropertyChanging("Adresse1", "AdresseCompleteFormatted")
            Me._MyAdresse.SetAdresse1(adresse1)
            Me.OnPropertyChanged("Adresse1", "AdresseCompleteFormatted")
        End Sub

        Public Sub SetAdresse2(ByVal adresse2 As String)
            Me.OnPropertyChanging("Adresse2", "AdresseCompleteFormatted")
            Me._MyAdresse.SetAdresse2(adresse2)
            Me.OnPropertyChanged("Adresse2", "AdresseCompleteFormatted")
        End Sub

        Public Sub SetCPostal(ByVal codePostal As String)
            ' Postal code and commune feed both CodePostalCommuneComplet and the formatted
            ' address, so this setter and SetCommune announce the same three names.
            Me.OnPropertyChanging("CodePostal", "CodePostalCommuneComplet", "AdresseCompleteFormatted")
            Me._MyAdresse.SetCPostal(codePostal)
            Me.OnPropertyChanged("CodePostal", "CodePostalCommuneComplet", "AdresseCompleteFormatted")
        End Sub

        Public Sub SetCommune(ByVal commune As String)
            Me.OnPropertyChanging("Commune", "CodePostalCommuneComplet", "AdresseCompleteFormatted")
            Me._MyAdresse.SetCommune(commune)
            Me.OnPropertyChanged("Commune", "CodePostalCommuneComplet", "AdresseCompleteFormatted")
        End Sub

        Public Sub SetTel1(ByVal tel1 As String)
            ' Each telephone or fax setter announces the raw value and its formatted counterpart
            ' as a pair.
            Me.OnPropertyChanging("Telephone1", "Telephone1Formatted")
            Me._MyAdresse.SetTel1(tel1)
            Me.OnPropertyChanged("Telephone1", "Telephone1Formatted")
        End Sub

        Public Sub SetTel2(ByVal tel2 As String)
            Me.OnPropertyChanging("Telephone2", "Telephone2Formatted")
            Me._MyAdresse.SetTel2(tel2)
            Me.OnPropertyChanged("Telephone2", "Telephone2Formatted")
        End Sub

        Public Sub SetFax(ByVal fax As String)
            Me.OnPropertyChanging("Fax", "FaxFormatted")
            Me._MyAdresse.SetFax(fax)
            Me.OnPropertyChanged("Fax", "FaxFormatted")
        End Sub

        Public Sub SetMail(ByVal mail As String)
            ' Mail has no derived property, so only its own name is announced.
            Me.OnPropertyChanging("Mail")
            Me._MyAdresse.SetMail(mail)
            Me.OnPropertyChanged("Mail")
        End Sub

        Public Sub SetNomContact(ByVal nomContact As String)
            Me.OnPropertyChanging("NomContact")
            Me._MyAdresse.SetNomContact(nomContact)
            Me.OnPropertyChanged("NomContact")
        End Sub

        ''' <summary>
        ''' Complete une adresse de classe <see cref="Lordaren.Belterex.Objets.AdresseTiersBelterex">AdresseTiersBelterex</see>
        ''' </summary>
        ''' <param name="adr">Adresse de classe <see cref="Lordaren.Belterex.Objets.AdresseTiersBelterex">AdresseTiersBelterex</see></param>
        Public Sub SetCompleteAdresse(ByVal adr As ISimpleAdresse)
            ' Accepts any ISimpleAdresse, not only the class named in the summary. Every
            ' address-backed property is announced before and after, because
            ' SimpleAdresse.SetCompleteAdresse may replace all fields at once.
            Me.OnPropertyChanging("Civilite", "Nom", "NomComplet", "Adresse1", "Adresse2", "CodePostal", "Commune", "CodePostalCommuneComplet", "AdresseCompleteFormatted", _
                "Telephone1", "Telephone1Formatted", "Telephone2", "Telephone2Formatted", "Fax", "FaxFormatted", "Mail", "NomContact")
            Me._MyAdresse.SetCompleteAdresse(adr)
            Me.OnPropertyChanged("Civilite", "Nom", "NomComplet", "Adresse1", "Adresse2", "CodePostal", "Commune", "CodePostalCommuneComplet", "AdresseCompleteFormatted", _
                "Telephone1", "Telephone1Formatted", "Telephone2", "Telephone2Formatted", "Fax", "FaxFormatted", "Mail", "NomContact")
        End Sub

#End Region
    End Class
End Namespace
