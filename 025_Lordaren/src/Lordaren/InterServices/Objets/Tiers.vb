' Represents a Tiers record: an identifier, names, registry numbers, activity dates and an
' embedded Adresse that backs every IAdresse member. FillEntityFromDataRow turns a DataRow into
' fields, mapping DBNull to empty strings or Date.MinValue, and the FastSerializer overrides write
' and read the same fields in one fixed order. EntrepriseBellemex, the courier and billing
' addresses and InfoCheptel are loaded lazily, each behind its own loaded flag. The Set methods
' wrap each change in changing and changed notifications. Loading by number goes through the
' shared LoadTiersCallback, so the static LoadTiers functions return whatever type the registered
' callback builds, while equality and ordering are defined on the identifier.
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports Lordaren.Bellemex.Objets

Namespace Lordaren.InterServices.Objets

    ''' <summary>
    ''' Two serialization paths end in the DataEntity base: the standard formatter path through the
    ''' deserialization constructor and GetObjectData, and the FastSerializer path through
    ''' InternalSerializeOwnedData and InternalDeserializeOwnedData.
    ''' </summary>
    <Serializable>
    Public Class Tiers
        Inherits GallaTor.Objets.Core.DataEntity
        Implements GallaTor.UI.Core.ITiersInformation
        Implements GallaTor.Objets.Core.IAdresse
        Implements IComparable(Of Tiers)

#Region "Membres privés"

        ''' <summary>
        ''' Nothing after the parameterless constructor until SetNumeroTiers or
        ''' FillEntityFromDataRow assigns it. IdentifiantTiers, FormattedNumeroTiers and
        ''' LienHttpBellemex test for Nothing, but Equals, TiersUniqueId, TiersGlobalId,
        ''' LibelleTypeTiers and ReloadDataRow read it directly, so they need it set.
        ''' </summary>
        Private _NumeroTiers As IdentifiantTiers
        ''' <summary>
        ''' The only input LienHttpBellemex passes to the URI builder; FillEntityFromDataRow stores
        ''' it without trimming.
        ''' </summary>
        Private _ExternalTableId As String
        Private _Denomination As String
        Private _DenominationCourte As String
        ''' <summary>
        ''' Backing object for every IAdresse member and for the address setters, which change it in
        ''' place; FillEntityFromDataRow replaces it with a new instance instead of updating it.
        ''' </summary>
        Private _MyAdresse As GallaTor.Objets.Core.Adresse
        ''' <summary>
        ''' Filled from the CodeOctave column and used as the lookup key for EntrepriseBellemex.
        ''' </summary>
        Private _CodeBellemex As String
        Private _Siren As String
        Private _Siret As String
        Private _Numagrin As String
        Private _Numagrit As String
        ''' <summary>
        ''' Date.MinValue marks a missing date, and the label properties treat a MinValue end date
        ''' as an open period.
        ''' </summary>
        Private _DtDebActivite As Date
        Private _DtFinActivite As Date
        Private _CategorieCheptelBovin As String
        Private _EntrepriseBellemex As Lordaren.Bellemex.Objets.EntrepriseBellemex
        ''' <summary>
        ''' False means the next read of EntrepriseBellemex performs the lookup, even if
        ''' _EntrepriseBellemex already holds an object.
        ''' </summary>
        Private _Loaded_EntrepriseBellemex As Boolean

        ''' <summary>
        ''' Each lazily loaded value below is paired with a flag: the getter calls the matching
        ''' overridable Load method only while the flag is False. Value and flag are both
        ''' serialized, so a deserialized copy keeps its cache state.
        ''' </summary>
        Private _AdresseCourrier As GallaTor.Objets.Core.IAdresse
        Private _LoadedAdresseCourrier As Boolean
        Private _AdresseFacturation As GallaTor.Objets.Core.IAdresse
        Private _LoadedAdresseFacturation As Boolean

        Private _InfoCheptel As ICheptelInfo
        Private _LoadedInfoCheptel As Boolean

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Creates an empty entity. The address is allocated so the IAdresse getters that read
        ''' _MyAdresse work at once, while the identifier stays Nothing until it is set.
        ''' </summary>
        Protected Sub New()
            Me._MyAdresse = New GallaTor.Objets.Core.Adresse()
            Me._NumeroTiers = Nothing
        End Sub

        ''' <summary>
        ''' Builds the entity from a data row through the base constructor. In this class,
        ''' _MyAdresse and the other fields of a row-built instance are filled only by
        ''' FillEntityFromDataRow.
        ''' </summary>
        Protected Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region "Constructeur de désérialisation"

        ' Required by framework for deserialization...
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Methodes publiques"

        ''' <summary>
        ''' Orders by formatted identifier with an ordinal, case-sensitive comparison and ignores
        ''' dates. A Nothing argument is compared as the empty string, so "A" compared with Nothing
        ''' gives a positive result. Two Tiers with the same number but different start dates
        ''' compare as 0 here, although Equals returns False for them.
        ''' </summary>
        Public Overloads Function CompareTo(other As Tiers) As Integer Implements IComparable(Of Tiers).CompareTo
            Dim secondOrderFormattedNum As String = If(other Is Nothing, String.Empty, other.FormattedNumeroTiers)
            Return String.Compare(Me.FormattedNumeroTiers, secondOrderFormattedNum, StringComparison.Ordinal)
        End Function

        ''' <summary>
        ''' Two Tiers are equal when their identifiers match under IdentifiantTiers.Equals and their
        ''' activity start dates are the same. Names, address and end date are ignored, and any
        ''' argument that is not a Tiers, Nothing included, gives False.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other As Tiers = TryCast(obj, Tiers)
            If other Is Nothing Then
                Return False
            End If

            If Not Me._NumeroTiers.Equals(other.NumeroTiers) Then
                Return False
            End If

            If Not Me._DtDebActivite.Equals(other.DateDebutActivite) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Built only from the two values that Equals compares, joined with a bitwise Or.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Me.NumeroTiers.GetHashCode() Or Me.DateDebutActivite.GetHashCode()
        End Function

        ''' <summary>
        ''' Empty string when no identifier is set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.FormattedNumeroTiers
        End Function

#End Region

#Region "Methodes de sérialisation"

        <System.Security.SecurityCritical>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            ' Only the base class data goes into info here; the fields of this class are not
            ' added.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the fields after the base data in a fixed order, and InternalDeserializeOwnedData
        ''' reads them back in exactly this order with matching calls. Any field added, removed or
        ''' moved must change both methods the same way, or every later field is read from the wrong
        ''' position.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            MyBase.InternalSerializeOwnedData(writer, context)

            ' Reference-type members go through WriteObject and are cast back after ReadObject;
            ' strings and dates use the optimized writers, paired with ReadOptimizedString and
            ' ReadOptimizedDateTime.
            writer.WriteObject(Me._NumeroTiers)
            writer.WriteOptimized(Me._ExternalTableId)
            writer.WriteOptimized(Me._Denomination)
            writer.WriteOptimized(Me._DenominationCourte)
            writer.WriteObject(Me._MyAdresse)
            writer.WriteOptimized(Me._CodeBellemex)
            writer.WriteOptimized(Me._Siren)
            writer.WriteOptimized(Me._Siret)
            writer.WriteOptimized(Me._Numagrin)
            writer.WriteOptimized(Me._Numagrit)
            writer.WriteOptimized(Me._DtDebActivite)
            writer.WriteOptimized(Me._DtFinActivite)
            writer.WriteOptimized(Me._CategorieCheptelBovin)
            writer.WriteObject(Me._EntrepriseBellemex)
            ' The loaded flag travels with its value, so an enterprise lookup already made, even
            ' one that returned Nothing, is not repeated after deserialization.
            writer.Write(Me._Loaded_EntrepriseBellemex)

            writer.WriteObject(Me._AdresseCourrier)
            writer.Write(Me._LoadedAdresseCourrier)
            writer.WriteObject(Me._AdresseFacturation)
            writer.Write(Me._LoadedAdresseFacturation)
            writer.WriteObject(Me._InfoCheptel)
            writer.Write(Me._LoadedInfoCheptel)
        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData: base data first, then each field in the same order.
        ''' The DirectCast calls throw InvalidCastException when a stream holds another type at a
        ''' given position.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                Me._NumeroTiers = DirectCast(.ReadObject(), IdentifiantTiers)
                Me._ExternalTableId = .ReadOptimizedString()
                Me._Denomination = .ReadOptimizedString()
                Me._DenominationCourte = .ReadOptimizedString()
                Me._MyAdresse = DirectCast(.ReadObject(), GallaTor.Objets.Core.Adresse)
                Me._CodeBellemex = .ReadOptimizedString()
                Me._Siren = .ReadOptimizedString()
                Me._Siret = .ReadOptimizedString()
                Me._Numagrin = .ReadOptimizedString()
                Me._Numagrit = .ReadOptimizedString()
                Me._DtDebActivite = .ReadOptimizedDateTime()
                Me._DtFinActivite = .ReadOptimizedDateTime()
                Me._CategorieCheptelBovin = .ReadOptimizedString()
                Me._EntrepriseBellemex = DirectCast(.ReadObject(), Lordaren.Bellemex.Objets.EntrepriseBellemex)
                Me._Loaded_EntrepriseBellemex = .ReadBoolean()

                Me._AdresseCourrier = DirectCast(.ReadObject(), GallaTor.Objets.Core.IAdresse)
                Me._LoadedAdresseCourrier = .ReadBoolean()
                Me._AdresseFacturation = DirectCast(.ReadObject(), GallaTor.Objets.Core.IAdresse)
                Me._LoadedAdresseFacturation = .ReadBoolean()
                Me._InfoCheptel = DirectCast(.ReadObject(), ICheptelInfo)
                Me._LoadedInfoCheptel = .ReadBoolean()
            End With
        End Sub

#End Region

#Region " LES PROPRIETES CLAIRES "

        ''' <summary>
        ''' Exposes only the raw Numero part of the identifier, without the formatting
        ''' FormattedNumeroTiers applies; empty when no identifier is set.
        ''' </summary>
        Public ReadOnly Property IdentifiantTiers As String Implements GallaTor.UI.Core.ITiersInformation.IdentifiantTiers
            Get
                If Me._NumeroTiers IsNot Nothing Then
                    Return Me._NumeroTiers.Numero
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property DenominationTiers As String Implements GallaTor.UI.Core.ITiersInformation.DenominationTiers
            Get
                Return Me._Denomination
            End Get
        End Property

        Public ReadOnly Property DenominationCourteTiers As String Implements GallaTor.UI.Core.ITiersInformation.DenominationCourteTiers
            Get
                Return Me._DenominationCourte
            End Get
        End Property

        ''' <summary>
        ''' Same value as Commune, exposed through ITiersInformation.
        ''' </summary>
        Public ReadOnly Property CommuneTiers As String Implements GallaTor.UI.Core.ITiersInformation.CommuneTiers
            Get
                Return Me._MyAdresse.Commune
            End Get
        End Property

        ''' <summary>
        ''' Fetches the current row for this Tiers by number and type through ReadData, which throws
        ''' ArgumentNullException when no identifier is set.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                Return Tiers.ReadData(Me._NumeroTiers)
            End Get
        End Property

        ''' <summary>
        ''' Copies one row into the fields. DBNull text columns become empty strings and most values
        ''' are trimmed, except ExternalTableId, Denomination and DenominationCourte, which keep
        ''' their spaces. Missing dates become Date.MinValue. No property change notification is
        ''' raised for any field set here.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException(NameOf(dRow))

            ' A DBNull NumDetenteur selects the two-argument IdentifiantTiers constructor;
            ' otherwise the trimmed holder number is passed as a third argument. NumeroTiers and
            ' TypeTiers are read without null tests, so a DBNull TypeTiers makes the CType
            ' conversion throw.
            Me._NumeroTiers = If(dRow.IsNull("NumDetenteur"), New IdentifiantTiers(dRow("NumeroTiers").ToString.Trim, CType(dRow("TypeTiers"), TypeTiersEnum)),
                                                             New IdentifiantTiers(dRow("NumeroTiers").ToString.Trim, CType(dRow("TypeTiers"), TypeTiersEnum), dRow("NumDetenteur").ToString.Trim))
            Me._ExternalTableId = If(dRow.IsNull("ExternalTableId"), String.Empty, dRow("ExternalTableId").ToString)
            Me._Denomination = If(dRow.IsNull("Denomination"), String.Empty, dRow("Denomination").ToString)
            Me._DenominationCourte = If(dRow.IsNull("DenominationCourte"), String.Empty, dRow("DenominationCourte").ToString)
            ' A fresh Adresse, so no value from an earlier fill survives, including Mail and
            ' NomContact, which this method never sets.
            Me._MyAdresse = New GallaTor.Objets.Core.Adresse()
            ' The only address column read without an IsNull test. DBNull.ToString returns the
            ' empty string, so a null value still ends up empty.
            Me._MyAdresse.SetDestinataire1(dRow("Destinataire1").ToString.Trim)
            If Not dRow.IsNull("Destinataire2") Then
                Me._MyAdresse.SetDestinataire2(dRow("Destinataire2").ToString.Trim)
            Else
                Me._MyAdresse.SetDestinataire2(String.Empty)
            End If
            If Not dRow.IsNull("ComplAdresse") Then
                Me._MyAdresse.SetComplementAdresse(dRow("ComplAdresse").ToString.Trim)
            Else
                Me._MyAdresse.SetComplementAdresse(String.Empty)
            End If
            If Not dRow.IsNull("AdresseVoie") Then
                Me._MyAdresse.SetAdresseVoie(dRow("AdresseVoie").ToString.Trim)
            Else
                Me._MyAdresse.SetAdresseVoie(String.Empty)
            End If
            If Not dRow.IsNull("DistribSpeciale") Then
                Me._MyAdresse.SetDistributionSpeciale(dRow("DistribSpeciale").ToString.Trim)
            Else
                Me._MyAdresse.SetDistributionSpeciale(String.Empty)
            End If
            If Not dRow.IsNull("CPostal") Then
                Me._MyAdresse.SetCodePostal(dRow("CPostal").ToString.Trim)
            Else
                Me._MyAdresse.SetCodePostal(String.Empty)
            End If
            If Not dRow.IsNull("Commune") Then
                Me._MyAdresse.SetCommune(dRow("Commune").ToString.Trim)
            Else
                Me._MyAdresse.SetCommune(String.Empty)
            End If
            If Not dRow.IsNull("Pays") Then
                Me._MyAdresse.SetPays(dRow("Pays").ToString.Trim)
            Else
                Me._MyAdresse.SetPays(String.Empty)
            End If
            If Not dRow.IsNull("Tel1") Then
                Me._MyAdresse.SetTelephone1(dRow("Tel1").ToString().Trim)
            Else
                Me._MyAdresse.SetTelephone1(String.Empty)
            End If
            If Not dRow.IsNull("Tel2") Then
                Me._MyAdresse.SetTelephone2(dRow("Tel2").ToString().Trim)
            Else
                Me._MyAdresse.SetTelephone2(String.Empty)
            End If
            If Not dRow.IsNull("Fax") Then
                Me._MyAdresse.SetFax(dRow("Fax").ToString().Trim)
            Else
                Me._MyAdresse.SetFax(String.Empty)
            End If

            ' The CodeOctave column fills _CodeBellemex, the key used by the EntrepriseBellemex
            ' lookup.
            Me._CodeBellemex = If(dRow.IsNull("CodeOctave"), String.Empty, dRow("CodeOctave").ToString.Trim)
            Me._Siren = If(dRow.IsNull("Siren"), String.Empty, dRow("Siren").ToString.Trim)
            Me._Siret = If(dRow.IsNull("Siret"), String.Empty, dRow("Siret").ToString.Trim)
            Me._Numagrin = If(dRow.IsNull("Numagrin"), String.Empty, dRow("Numagrin").ToString.Trim)
            Me._Numagrit = If(dRow.IsNull("Numagrit"), String.Empty, dRow("Numagrit").ToString.Trim)
            ' CDate converts the column value; Date.MinValue is the missing-date marker used
            ' across the class.
            Me._DtDebActivite = If(dRow.IsNull("DtDebActivite"), Date.MinValue, CDate(dRow("DtDebActivite")))
            ' Copies the start date into the identifier built from the same row, so this line must
            ' stay after the assignment of _NumeroTiers.
            Me._NumeroTiers.SetDateDebutActivite(Me._DtDebActivite)
            Me._DtFinActivite = If(dRow.IsNull("DtFinActivite"), Date.MinValue, CDate(dRow("DtFinActivite")))
            Me._CategorieCheptelBovin = If(dRow.IsNull("CategorieCheptelBovin"), String.Empty, dRow("CategorieCheptelBovin").ToString.Trim)
            ' Clears the cache so EntrepriseBellemex is looked up again for the code just read,
            ' instead of keeping an enterprise from earlier data.
            Me._Loaded_EntrepriseBellemex = False

        End Sub


        ''' <summary>
        ''' Fixed label for the base type; the property is an Overrides without NotOverridable, so
        ''' derived types can replace it.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Tiers non typé"
            End Get
        End Property

        ''' <summary>
        ''' Goes through TiersUniqueId, so it needs an identifier to be set.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return Me.TiersUniqueId
            End Get
        End Property

#End Region

#Region " IMPLEMENTATION DE IAdresse "

        Public ReadOnly Property Destinataire1 As String Implements GallaTor.Objets.Core.IAdresse.Destinataire1
            Get
                ' Removes every asterisk from the stored value, so "*ABC*" becomes "ABC". Only
                ' Destinataire1 and Destinataire2 are filtered this way; the other address members
                ' return the stored text unchanged.
                Return Me._MyAdresse.Destinataire1.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property Destinataire2 As String Implements GallaTor.Objets.Core.IAdresse.Destinataire2
            Get
                Return Me._MyAdresse.Destinataire2.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property ComplementAdresse As String Implements GallaTor.Objets.Core.IAdresse.ComplementAdresse
            Get
                Return Me._MyAdresse.ComplementAdresse
            End Get
        End Property

        Public ReadOnly Property AdresseVoie As String Implements GallaTor.Objets.Core.IAdresse.AdresseVoie
            Get
                Return Me._MyAdresse.AdresseVoie
            End Get
        End Property

        Public ReadOnly Property DistributionSpeciale As String Implements GallaTor.Objets.Core.IAdresse.DistributionSpeciale
            Get
                Return Me._MyAdresse.DistributionSpeciale
            End Get
        End Property

        Public ReadOnly Property CodePostal As String Implements GallaTor.Objets.Core.IAdresse.CodePostal
            Get
                Return Me._MyAdresse.CodePostal
            End Get
        End Property

        Public ReadOnly Property Commune As String Implements GallaTor.Objets.Core.IAdresse.Commune
            Get
                Return Me._MyAdresse.Commune
            End Get
        End Property

        ''' <summary>
        ''' Computed by the inner address from postal code and commune; SetCodePostal and SetCommune
        ''' both report it as changed.
        ''' </summary>
        Public ReadOnly Property CodePostalCommune As String Implements GallaTor.Objets.Core.IAdresse.CodePostalCommune
            Get
                Return Me._MyAdresse.CodePostalCommune
            End Get
        End Property

        Public ReadOnly Property Pays As String Implements GallaTor.Objets.Core.IAdresse.Pays
            Get
                Return Me._MyAdresse.Pays
            End Get
        End Property

        Public ReadOnly Property Telephone1 As String Implements GallaTor.Objets.Core.IAdresse.Telephone1
            Get
                Return Me._MyAdresse.Telephone1
            End Get
        End Property

        Public ReadOnly Property Telephone1Formatted As String Implements GallaTor.Objets.Core.IAdresse.Telephone1Formatted
            Get
                Return Me._MyAdresse.Telephone1Formatted
            End Get
        End Property

        Public ReadOnly Property Telephone2 As String Implements GallaTor.Objets.Core.IAdresse.Telephone2
            Get
                Return Me._MyAdresse.Telephone2
            End Get
        End Property

        Public ReadOnly Property Telephone2Formatted As String Implements GallaTor.Objets.Core.IAdresse.Telephone2Formatted
            Get
                Return Me._MyAdresse.Telephone2Formatted
            End Get
        End Property

        Public ReadOnly Property Fax As String Implements GallaTor.Objets.Core.IAdresse.Fax
            Get
                Return Me._MyAdresse.Fax
            End Get
        End Property

        Public ReadOnly Property FaxFormatted As String Implements GallaTor.Objets.Core.IAdresse.FaxFormatted
            Get
                Return Me._MyAdresse.FaxFormatted
            End Get
        End Property

        Public ReadOnly Property Mail As String Implements GallaTor.Objets.Core.IAdresse.Mail
            Get
                Return Me._MyAdresse.Mail
            End Get
        End Property

        Public ReadOnly Property AdresseSeuleFormatted As String Implements GallaTor.Objets.Core.IAdresse.AdresseSeuleFormatted
            Get
                Return Me._MyAdresse.AdresseSeuleFormatted
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteFormatted As String Implements GallaTor.Objets.Core.IAdresse.AdresseCompleteFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteFormatted
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteAvecPaysFormatted As String Implements GallaTor.Objets.Core.IAdresse.AdresseCompleteAvecPaysFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteAvecPaysFormatted
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteTelFaxFormatted As String Implements GallaTor.Objets.Core.IAdresse.AdresseCompleteTelFaxFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteTelFaxFormatted
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteAvecPaysTelFaxFormatted As String Implements GallaTor.Objets.Core.IAdresse.AdresseCompleteAvecPaysTelFaxFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteAvecPaysTelFaxFormatted
            End Get
        End Property

        Public ReadOnly Property NomContact As String Implements GallaTor.Objets.Core.IAdresse.NomContact
            Get
                Return Me._MyAdresse.NomContact
            End Get
        End Property

        Public ReadOnly Property TelephonesFormatted As String Implements GallaTor.Objets.Core.IAdresse.TelephonesFormatted
            Get
                Return Me._MyAdresse.TelephonesFormatted
            End Get
        End Property

        Public ReadOnly Property TelephonesFaxFormatted As String Implements GallaTor.Objets.Core.IAdresse.TelephonesFaxFormatted
            Get
                Return Me._MyAdresse.TelephonesFaxFormatted
            End Get
        End Property


        ''' <summary>
        ''' Delegates to the inner Adresse, so the result depends only on address data and not on
        ''' any other Tiers field.
        ''' </summary>
        Public Function CompareAdresse(otherAdresse As GallaTor.Objets.Core.IAdresse) As Boolean Implements GallaTor.Objets.Core.IAdresse.CompareAdresse
            Return Me._MyAdresse.CompareAdresse(otherAdresse)
        End Function

#End Region

#Region " AUTRES PROPRIETES"

        ''' <summary>
        ''' TiersUniqueId and TiersGlobalId come straight from the identifier and need it to be set.
        ''' </summary>
        Public ReadOnly Property TiersUniqueId As String
            Get
                Return Me._NumeroTiers.UniqueId
            End Get
        End Property

        Public ReadOnly Property TiersGlobalId As String
            Get
                Return Me._NumeroTiers.GlobalId
            End Get
        End Property

        ''' <summary>
        ''' Gives derived classes the mutable Adresse itself. Changes made through it skip the
        ''' notifications the Set methods raise.
        ''' </summary>
        Protected ReadOnly Property InnerAdresse As GallaTor.Objets.Core.Adresse
            Get
                Return Me._MyAdresse
            End Get
        End Property

        ''' <summary>
        ''' Maps the identifier type to a display label; None and any value not listed both give
        ''' "N/A". Needs an identifier to be set.
        ''' </summary>
        Public ReadOnly Property LibelleTypeTiers As String
            Get
                Select Case Me._NumeroTiers.TypeTiers
                    Case TypeTiersEnum.Cheptel
                        Return "Cheptel"
                    Case TypeTiersEnum.EntrepriseBellemex
                        Return "Entreprise Bellemex"
                    Case TypeTiersEnum.CheptelOSVosgienne
                        Return "Cheptel OS Vosgienne"
                    Case TypeTiersEnum.None
                        Return "N/A"
                    Case Else
                        Return "N/A"
                End Select
            End Get
        End Property

        Public ReadOnly Property NumeroTiers As IdentifiantTiers
            Get
                Return Me._NumeroTiers
            End Get
        End Property

        ''' <summary>
        ''' Empty string when no identifier is set. This value is the sort key used by CompareTo and
        ''' the text returned by ToString.
        ''' </summary>
        Public ReadOnly Property FormattedNumeroTiers As String
            Get
                If Me._NumeroTiers IsNot Nothing Then
                    Return Me._NumeroTiers.IdentifiantTiersFormatted
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same guard as FormattedNumeroTiers, returning the identifier's Insecable formatted text
        ''' instead.
        ''' </summary>
        Public ReadOnly Property FormattedNumeroTiersInsecable As String
            Get
                If Me._NumeroTiers IsNot Nothing Then
                    Return Me._NumeroTiers.IdentifiantTiersFormattedInsecable
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property ExternalTableId As String
            Get
                Return Me._ExternalTableId
            End Get
        End Property

        Public ReadOnly Property Denomination As String
            Get
                Return Me._Denomination
            End Get
        End Property

        Public ReadOnly Property DenominationCourte As String
            Get
                Return Me._DenominationCourte
            End Get
        End Property

        Public ReadOnly Property CodeBellemex As String
            Get
                ' Gives an empty string when no code was ever set, since only
                ' FillEntityFromDataRow and SetCodeBellemex assign the field.
                Return If(Me._CodeBellemex, String.Empty)
            End Get
        End Property

        Public ReadOnly Property DateDebutActivite As Date
            Get
                Return Me._DtDebActivite
            End Get
        End Property

        Public ReadOnly Property DateFinActivite As Date
            Get
                Return Me._DtFinActivite
            End Get
        End Property

        Public ReadOnly Property Siren As String
            Get
                Return Me._Siren
            End Get
        End Property

        Public ReadOnly Property Siret As String
            Get
                Return Me._Siret
            End Get
        End Property

        Public ReadOnly Property Numagrin As String
            Get
                Return Me._Numagrin
            End Get
        End Property

        Public ReadOnly Property Numagrit As String
            Get
                Return Me._Numagrit
            End Get
        End Property

        ''' <summary>
        ''' Catégorie cheptel bovin
        ''' </summary>
        Public ReadOnly Property CategorieCheptelBovin As String
            Get
                Return Me._CategorieCheptelBovin
            End Get
        End Property

        ''' <summary>
        ''' Builds "N°{number} - {denomination} {commune} ({start}-{end})" from short date strings
        ''' in the current culture. An end date of Date.MinValue selects the open form: number 123,
        ''' denomination X, commune Y, start 01/02/2020 and no end give "N°123 - X Y (01/02/2020-
        ''' Pas de fin)". A missing start date prints as the short form of Date.MinValue.
        ''' </summary>
        Public Overridable ReadOnly Property LibelleTiersComplet As String
            Get
                If Me._DtFinActivite <> Date.MinValue Then
                    Return StringExtensions.ToFormatInvariant("N°{0} - {1} {2} ({3}-{4})", Me._NumeroTiers.Numero, Me.DenominationTiers, Me.CommuneTiers, Me._DtDebActivite.ToShortDateString, Me._DtFinActivite.ToShortDateString)
                Else
                    Return StringExtensions.ToFormatInvariant("N°{0} - {1} {2} ({3}- Pas de fin)", Me._NumeroTiers.Numero, Me.DenominationTiers, Me.CommuneTiers, Me._DtDebActivite.ToShortDateString)
                End If
            End Get
        End Property

        ''' <summary> N° de détenteur si Existe, sinon Vide. </summary>
        Public Overridable ReadOnly Property LibelleNumeroDetenteurSeul As String
            Get
                ' In this class, each of these four Overridable detenteur labels returns a fixed
                ' marker text regardless of the data.
                Return "## AFFICHAGE NON SUPPORTE ##"
            End Get
        End Property

        ''' <summary> N° de détenteur si Existe, sinon Vide. (Date Début Activite - Date Fin Activité) </summary>
        Public Overridable ReadOnly Property LibelleNumeroDetenteurDate As String
            Get
                Return "## AFFICHAGE NON SUPPORTE ##"
            End Get
        End Property

        ''' <summary> N° de détenteur si Existe, sinon Vide. (Denomination courte) </summary>
        Public Overridable ReadOnly Property LibelleNumeroDetenteurNom As String
            Get
                Return "## AFFICHAGE NON SUPPORTE ##"
            End Get
        End Property

        ''' <summary> N° de détenteur si Existe, sinon Vide. (Denomination courte & Date Début Activite - Date Fin Activité) </summary>
        Public Overridable ReadOnly Property LibelleNumeroDetenteurNomDate As String
            Get
                Return "## AFFICHAGE NON SUPPORTE ##"
            End Get
        End Property

#Region " PROPRIETES LIBELLES "

        ''' <summary>
        ''' Plain denomination; declared Overridable so derived types can change it.
        ''' </summary>
        Public Overridable ReadOnly Property LibelleDenominationSeul As String
            Get
                Return Me.DenominationTiers
            End Get
        End Property

        ''' <summary>
        ''' Same end-date rule as LibelleTiersComplet, without number and commune: denomination X,
        ''' start 01/02/2020 and end 31/12/2021 give "X (01/02/2020-31/12/2021)".
        ''' </summary>
        Public Overridable ReadOnly Property LibelleDenominationDate As String
            Get
                If Me._DtFinActivite <> Date.MinValue Then
                    Return StringExtensions.ToFormatInvariant("{0} ({1}-{2})", Me.DenominationTiers, Me._DtDebActivite.ToShortDateString, Me._DtFinActivite.ToShortDateString)
                Else
                    Return StringExtensions.ToFormatInvariant("{0} ({1}- Pas de fin)", Me.DenominationTiers, Me._DtDebActivite.ToShortDateString)
                End If
            End Get
        End Property

#End Region

#End Region

#Region " AUTRES PROPRIETES METIER "

        ''' <summary>
        ''' Delegates to the overridable GiveNomAgentCL, which returns the empty string in this
        ''' class.
        ''' </summary>
        Public ReadOnly Property NomAgentCL As String
            Get
                Return GiveNomAgentCL()
            End Get
        End Property

#End Region

#Region "AUTRES PROPRIETES"

        Public ReadOnly Property EntrepriseBellemex As Lordaren.Bellemex.Objets.EntrepriseBellemex
            Get
                ' The lookup runs once per code. A Nothing result is cached as well and is not
                ' retried until SetCodeBellemex clears the flag.
                If Not Me._Loaded_EntrepriseBellemex Then
                    ' Passes the raw field, which is Nothing when no code has been assigned,
                    ' unlike the CodeBellemex property, which substitutes an empty string.
                    Me._EntrepriseBellemex = Lordaren.Bellemex.Objets.EntrepriseBellemex.LoadCodeBellemex(Me._CodeBellemex)
                    Me._Loaded_EntrepriseBellemex = True
                End If
                Return Me._EntrepriseBellemex
            End Get
        End Property

        ''' <summary>
        ''' The first read calls LoadAdresseCourrier; once the flag is True, later reads return the
        ''' field without calling it again.
        ''' </summary>
        Public ReadOnly Property AdresseCourrier As GallaTor.Objets.Core.IAdresse
            Get
                If Not Me._LoadedAdresseCourrier Then LoadAdresseCourrier()
                Return Me._AdresseCourrier
            End Get
        End Property

        ''' <summary>
        ''' False when there is no courier address; otherwise True only when Adresse.CompareAdresse
        ''' finds that the inner address and the courier address differ. Reading this property can
        ''' trigger LoadAdresseCourrier.
        ''' </summary>
        Public ReadOnly Property HasDifferentAdresseCourrier As Boolean
            Get
                If Me.AdresseCourrier Is Nothing Then
                    Return False
                Else
                    Return Not Me._MyAdresse.CompareAdresse(Me.AdresseCourrier)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same lazy pattern as AdresseCourrier, through LoadAdresseFacturation.
        ''' </summary>
        Public ReadOnly Property AdresseFacturation As GallaTor.Objets.Core.IAdresse
            Get
                If Not Me._LoadedAdresseFacturation Then LoadAdresseFacturation()
                Return Me._AdresseFacturation
            End Get
        End Property

        ''' <summary>
        ''' Same lazy pattern as AdresseCourrier, through LoadInfoCheptel.
        ''' </summary>
        Public ReadOnly Property InfoCheptel As ICheptelInfo
            Get
                If Not Me._LoadedInfoCheptel Then LoadInfoCheptel()
                Return Me._InfoCheptel
            End Get
        End Property

        ''' <summary>
        ''' Delegates to the overridable GiveTiersActuel, which returns this instance in this class.
        ''' </summary>
        Public ReadOnly Property TiersActuel As Tiers
            Get
                Return GiveTiersActuel()
            End Get
        End Property

#End Region

#Region "Link helpers"

        ''' <summary> Gets Bellemex HTTP URI host. </summary>
        ''' <remarks>
        ''' <para>Can return a <see langword="Uri" /> for Bellemex enterprise.</para>
        ''' </remarks>
        Public ReadOnly Property LienHttpBellemex As Uri
            Get
                ' Returns Nothing unless there is an ExternalTableId, an identifier, and a type
                ' among EntrepriseBellemex, Cheptel and CheptelOSVosgienne. For those types the
                ' URI is built from ExternalTableId alone, so the type only decides whether a URI
                ' is returned.
                If String.IsNullOrEmpty(Me._ExternalTableId) Then
                    Return Nothing
                End If

                If Me._NumeroTiers Is Nothing Then
                    Return Nothing
                End If

                Select Case Me._NumeroTiers.TypeTiers
                    Case TypeTiersEnum.EntrepriseBellemex,
                         TypeTiersEnum.Cheptel,
                         TypeTiersEnum.CheptelOSVosgienne

                        Return Lordaren.Bellemex.BellemexUriBuilder.BuildEnterpriseUri(Me._ExternalTableId)
                    Case Else

                        Return Nothing
                End Select

            End Get
        End Property

#End Region

#Region "Methodes de modification des proprietes publiques"


        ''' <summary>
        ''' Each postal address setter raises OnPropertyChanging with the edited member and the four
        ''' full-address formatted properties, changes the inner address, then raises
        ''' OnPropertyChanged with the same names. A name left out of either list leaves a bound
        ''' display showing stale text.
        ''' </summary>
        Protected Sub SetDestinataire1(dest1 As String)
            Me.OnPropertyChanging({NameOf(Tiers.Destinataire1),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
            Me._MyAdresse.SetDestinataire1(dest1)
            Me.OnPropertyChanged({NameOf(Tiers.Destinataire1),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
        End Sub

        Protected Sub SetDestinataire2(dest2 As String)
            Me.OnPropertyChanging({NameOf(Tiers.Destinataire2),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
            Me._MyAdresse.SetDestinataire2(dest2)
            Me.OnPropertyChanged({NameOf(Tiers.Destinataire2),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
        End Sub

        Protected Sub SetComplementAdresse(complAdr As String)
            Me.OnPropertyChanging({NameOf(Tiers.ComplementAdresse),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
            Me._MyAdresse.SetComplementAdresse(complAdr)
            Me.OnPropertyChanged({NameOf(Tiers.ComplementAdresse),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
        End Sub

        Protected Sub SetAdresseVoie(adresVoie As String)
            Me.OnPropertyChanging({NameOf(Tiers.AdresseVoie),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
            Me._MyAdresse.SetAdresseVoie(adresVoie)
            Me.OnPropertyChanged({NameOf(Tiers.AdresseVoie),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
        End Sub

        Protected Sub SetDistributionSpeciale(distSpec As String)
            Me.OnPropertyChanging({NameOf(Tiers.DistributionSpeciale),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
            Me._MyAdresse.SetDistributionSpeciale(distSpec)
            Me.OnPropertyChanged({NameOf(Tiers.DistributionSpeciale),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
        End Sub

        ''' <summary>
        ''' The postal code and commune setters also report CodePostalCommune, which is built from
        ''' both parts.
        ''' </summary>
        Protected Sub SetCodePostal(cPost As String)
            Me.OnPropertyChanging({NameOf(Tiers.CodePostal), NameOf(Tiers.CodePostalCommune),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
            Me._MyAdresse.SetCodePostal(cPost)
            Me.OnPropertyChanged({NameOf(Tiers.CodePostal), NameOf(Tiers.CodePostalCommune),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
        End Sub

        Protected Sub SetCommune(com As String)
            Me.OnPropertyChanging({NameOf(Tiers.Commune), NameOf(Tiers.CodePostalCommune),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
            Me._MyAdresse.SetCommune(com)
            Me.OnPropertyChanged({NameOf(Tiers.Commune), NameOf(Tiers.CodePostalCommune),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
        End Sub

        Protected Sub SetPays(pays As String)
            Me.OnPropertyChanging({NameOf(Tiers.Pays),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
            Me._MyAdresse.SetPays(pays)
            Me.OnPropertyChanged({NameOf(Tiers.Pays),
                                    NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted)})
        End Sub

        ''' <summary>
        ''' The phone, fax, mail and contact setters are public, unlike the postal address setters,
        ''' and each reports only its member and, where one exists, its formatted form.
        ''' </summary>
        Public Sub SetTelephone1(tel1 As String)
            Me.OnPropertyChanging({NameOf(Tiers.Telephone1), NameOf(Tiers.Telephone1Formatted)})
            Me._MyAdresse.SetTelephone1(tel1)
            Me.OnPropertyChanged({NameOf(Tiers.Telephone1), NameOf(Tiers.Telephone1Formatted)})
        End Sub

        Public Sub SetTelephone2(tel2 As String)
            Me.OnPropertyChanging({NameOf(Tiers.Telephone2), NameOf(Tiers.Telephone2Formatted)})
            Me._MyAdresse.SetTelephone2(tel2)
            Me.OnPropertyChanged({NameOf(Tiers.Telephone2), NameOf(Tiers.Telephone2Formatted)})
        End Sub

        Public Sub SetFax(fax As String)
            Me.OnPropertyChanging({NameOf(Tiers.Fax), NameOf(Tiers.FaxFormatted)})
            Me._MyAdresse.SetFax(fax)
            Me.OnPropertyChanged({NameOf(Tiers.Fax), NameOf(Tiers.FaxFormatted)})
        End Sub

        Public Sub SetMail(mail As String)
            Me.OnPropertyChanging({NameOf(Tiers.Mail)})
            Me._MyAdresse.SetMail(mail)
            Me.OnPropertyChanged({NameOf(Tiers.Mail)})
        End Sub

        Public Sub SetNomContact(nomContact As String)
            Me.OnPropertyChanging({NameOf(Tiers.NomContact)})
            Me._MyAdresse.SetNomContact(nomContact)
            Me.OnPropertyChanged({NameOf(Tiers.NomContact)})
        End Sub

        ''' <summary>
        ''' Replaces the whole inner address from another IAdresse and reports every address member
        ''' in one changing and changed pair rather than one pair per field.
        ''' </summary>
        Public Sub SetCompleteAdresse(adr As GallaTor.Objets.Core.IAdresse)
            Me.OnPropertyChanging({NameOf(Tiers.Destinataire1), NameOf(Tiers.Destinataire2), NameOf(Tiers.ComplementAdresse), NameOf(Tiers.AdresseVoie),
                                    NameOf(Tiers.DistributionSpeciale), NameOf(Tiers.CodePostal), NameOf(Tiers.Commune), NameOf(Tiers.CodePostalCommune),
                                    NameOf(Tiers.Pays), NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted),
                                    NameOf(Tiers.Telephone1), NameOf(Tiers.Telephone1Formatted), NameOf(Tiers.Telephone2), NameOf(Tiers.Telephone2Formatted),
                                    NameOf(Tiers.Fax), NameOf(Tiers.FaxFormatted), NameOf(Tiers.Mail), NameOf(Tiers.NomContact)})

            Me._MyAdresse.SetCompleteAdresse(adr)

            Me.OnPropertyChanged({NameOf(Tiers.Destinataire1), NameOf(Tiers.Destinataire2), NameOf(Tiers.ComplementAdresse), NameOf(Tiers.AdresseVoie),
                                    NameOf(Tiers.DistributionSpeciale), NameOf(Tiers.CodePostal), NameOf(Tiers.Commune), NameOf(Tiers.CodePostalCommune),
                                    NameOf(Tiers.Pays), NameOf(Tiers.AdresseCompleteFormatted), NameOf(Tiers.AdresseCompleteAvecPaysFormatted),
                                    NameOf(Tiers.AdresseCompleteTelFaxFormatted), NameOf(Tiers.AdresseCompleteAvecPaysTelFaxFormatted),
                                    NameOf(Tiers.Telephone1), NameOf(Tiers.Telephone1Formatted), NameOf(Tiers.Telephone2), NameOf(Tiers.Telephone2Formatted),
                                    NameOf(Tiers.Fax), NameOf(Tiers.FaxFormatted), NameOf(Tiers.Mail), NameOf(Tiers.NomContact)})
        End Sub

        ''' <summary>
        ''' Reports the identifier together with the ids and labels derived from it. Some names are
        ''' written without the Tiers qualifier, which NameOf resolves to the same property names.
        ''' </summary>
        Protected Sub SetNumeroTiers(numTiers As IdentifiantTiers)
            Me.OnPropertyChanging({NameOf(Tiers.NumeroTiers), NameOf(TiersGlobalId), NameOf(TiersUniqueId),
                    NameOf(LibelleTiersComplet),
                    NameOf(LibelleNumeroDetenteurSeul), NameOf(LibelleNumeroDetenteurDate), NameOf(LibelleNumeroDetenteurNom), NameOf(LibelleNumeroDetenteurNomDate),
                    NameOf(LibelleDenominationSeul), NameOf(LibelleDenominationDate)})
            Me._NumeroTiers = numTiers
            Me.OnPropertyChanged({NameOf(Tiers.NumeroTiers), NameOf(Tiers.TiersGlobalId), NameOf(Tiers.TiersUniqueId),
                    NameOf(LibelleTiersComplet),
                    NameOf(LibelleNumeroDetenteurSeul), NameOf(LibelleNumeroDetenteurDate), NameOf(LibelleNumeroDetenteurNom), NameOf(LibelleNumeroDetenteurNomDate),
                    NameOf(LibelleDenominationSeul), NameOf(LibelleDenominationDate)})
        End Sub

        Protected Sub SetCodeBellemex(cdBellemex As String)
            Me.OnPropertyChanging({NameOf(Tiers.CodeBellemex)})
            Me._CodeBellemex = cdBellemex
            ' Invalidates the cached enterprise so the next read of EntrepriseBellemex loads it for
            ' the new code.
            Me._Loaded_EntrepriseBellemex = False
            Me.OnPropertyChanged({NameOf(Tiers.CodeBellemex)})
        End Sub


        ''' <summary>
        ''' The base loader only marks the value as loaded, so AdresseCourrier returns whatever
        ''' SetAdresseCourrier stored, Nothing by default. The flag is private, so an override must
        ''' call this base method; otherwise the flag stays False and the override runs on every
        ''' read.
        ''' </summary>
        Protected Overridable Sub LoadAdresseCourrier()
            Me._LoadedAdresseCourrier = True
        End Sub

        ''' <summary>
        ''' Stores the value with notifications but leaves the loaded flag alone, so a value set
        ''' before the first read is still followed by a call to LoadAdresseCourrier on that first
        ''' read.
        ''' </summary>
        Protected Sub SetAdresseCourrier(adr As GallaTor.Objets.Core.IAdresse)
            Me.OnPropertyChanging({NameOf(Tiers.AdresseCourrier)})
            Me._AdresseCourrier = adr
            Me.OnPropertyChanged({NameOf(Tiers.AdresseCourrier)})
        End Sub

        ''' <summary>
        ''' Same rule as LoadAdresseCourrier: overrides must call this base method to set the
        ''' private flag.
        ''' </summary>
        Protected Overridable Sub LoadAdresseFacturation()
            Me._LoadedAdresseFacturation = True
        End Sub

        Protected Sub SetAdresseFacturation(adr As GallaTor.Objets.Core.IAdresse)
            Me.OnPropertyChanging({NameOf(Tiers.AdresseFacturation)})
            Me._AdresseFacturation = adr
            Me.OnPropertyChanged({NameOf(Tiers.AdresseFacturation)})
        End Sub

        ''' <summary>
        ''' Same rule as LoadAdresseCourrier: overrides must call this base method to set the
        ''' private flag.
        ''' </summary>
        Protected Overridable Sub LoadInfoCheptel()
            Me._LoadedInfoCheptel = True
        End Sub

        Protected Sub SetInfoCheptel(info As ICheptelInfo)
            Me.OnPropertyChanging({NameOf(Tiers.InfoCheptel)})
            Me._InfoCheptel = info
            Me.OnPropertyChanged({NameOf(Tiers.InfoCheptel)})
        End Sub


        Protected Overridable Function GiveNomAgentCL() As String
            ' Doit être implémentée dans les classes spécialisées
            Return String.Empty
        End Function


        Protected Overridable Function GiveTiersActuel() As Tiers
            ' Doit être implémentée dans les classes spécialisées
            Return Me
        End Function


#End Region

#Region "Methodes d'acces aux données"

#Region "Chargement d'un tiers"

        ''' <summary> Un callback permettant de charger une entité dérivant de la classe <see cref="Tiers" /> </summary>
        ''' <remarks>
        ''' Cela permet d'éviter qu'un appel à la fonction statique <c> Tiers.LoadTiers</c> n'invoque la fonction <c>LoadTiers</c> du module base
        ''' forçant de facto l'instanciation de types incompatibles avec le comportement souhaité.
        ''' </remarks>
        Public Shared Property LoadTiersCallback As LoadTiersFunc

        ''' <summary> Valeur indiquant si un callback de chargement est défini pour la classe <c>Tiers</c>. </summary>
        Public Shared ReadOnly Property HasLoadTiersCallback As Boolean
            Get
                ' The callback is shared by Tiers and every subclass; both LoadTiers overloads
                ' throw TiersLoaderException while it is Nothing.
                Return LoadTiersCallback IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Runs the stored procedure with the identifier's number and type and returns the row as
        ''' GetDataRow gives it; ReloadDataRow is its caller in this class.
        ''' </summary>
        Private Shared Function ReadData(numeroTiers As IdentifiantTiers) As DataRow

            If numeroTiers Is Nothing Then Throw New ArgumentNullException(NameOf(numeroTiers))

            Const sp_get_TIERS_NumeroTiers_Dernier As String = "dbo.sp_get_TIERS_NumeroTiers_Dernier"

            Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, sp_get_TIERS_NumeroTiers_Dernier,
                New Microsoft.Data.SqlClient.SqlParameter("@NumeroTiers", numeroTiers.Numero),
                New Microsoft.Data.SqlClient.SqlParameter("@TypeTiers", numeroTiers.TypeTiers))
        End Function

        ''' <summary>
        ''' Charge un <c>Tiers</c> pour le numéro de tiers spécifié.
        ''' </summary>
        ''' <param name="numeroTiers">Le numéro de tiers à charger.</param>
        ''' <returns>Le <c>Tiers</c> désiré si le chargement a réussi. <c>Nothing</c> dans le cas contraire.</returns>
        ''' <remarks>
        ''' <para>
        ''' L'opération est relativement simple sauf dans le cas des cheptels qui doivent être traités différemment.
        ''' Pour les autres types de tiers, les valeurs uniques du tiers sont suffisantes.
        ''' </para>
        ''' <para>
        ''' Pour un cheptel avec un numéro de détenteur, ce numéro est transmis au callback de chargement.
        ''' </para>
        ''' </remarks>
        Public Overloads Shared Function LoadTiers(numeroTiers As IdentifiantTiers) As Tiers
            ' Checks run in this order: a Nothing identifier throws first, then a missing
            ' callback, before any load is tried.
            If numeroTiers Is Nothing Then Throw New ArgumentNullException(NameOf(numeroTiers))

            If Not Tiers.HasLoadTiersCallback Then
                Throw New TiersLoaderException("Le callback de la fonction de chargement d'un tiers n'est pas définie sur la classe <Tiers>.")
            End If

            ' Both calls pass Date.MinValue as the search date. Only a Cheptel identifier with a
            ' non-empty NumeroDetenteur forwards that holder number; every other case, including a
            ' Cheptel with an empty holder number, passes String.Empty.
            Return If(numeroTiers.TypeTiers = TypeTiersEnum.Cheptel _
                        And Not String.IsNullOrEmpty(numeroTiers.NumeroDetenteur),
                        Tiers.LoadTiersCallback.Invoke(numeroTiers, Date.MinValue, numeroTiers.NumeroDetenteur),
                        Tiers.LoadTiersCallback.Invoke(numeroTiers, Date.MinValue, String.Empty))
        End Function

        ''' <summary>
        ''' Charge un <see cref="Tiers"/> pour le numéro et la date de recherche spécifiées.
        ''' </summary>
        ''' <param name="numeroTiers">Le numéro de tiers à charger.</param>
        ''' <param name="dtRech">La date de recherche.</param>
        ''' <returns>Le <see cref="Tiers"/> désiré si le chargement a réussi. <c>Nothing</c> dans le cas contraire.</returns>
        ''' <remarks>
        ''' <para>
        ''' Le chargement avec date de recherche n'est valide que pour un tiers de type cheptel.
        ''' </para>
        ''' <para>
        ''' Pour un cheptel, on retourne le premier <see cref="Tiers"/> avec le même numéro et la date de début soit inférieure à la date de recherche
        ''' et la date de fin soit inexistante ou supérieure à la date de recherche.
        ''' </para>
        ''' </remarks>
        Public Overloads Shared Function LoadTiers(numeroTiers As IdentifiantTiers, dtRech As Date) As Tiers
            If numeroTiers Is Nothing Then Throw New ArgumentNullException(NameOf(numeroTiers))

            If Not Tiers.HasLoadTiersCallback Then
                Throw New TiersLoaderException("Le callback de la fonction de chargement d'un tiers n'est pas définie sur la classe <Tiers>.")
            End If

            ' Only Cheptel identifiers accept a search date; any other type raises
            ' ArgumentException after the null and callback checks have passed.
            If numeroTiers.TypeTiers <> TypeTiersEnum.Cheptel Then
                Throw New ArgumentException("Le chargement d'un tiers avec date de recherche n'est valide que pour un tiers de type <Cheptel>.")
            End If

            ' The holder number is never forwarded on this path, unlike the single-argument
            ' overload.
            Return Tiers.LoadTiersCallback.Invoke(numeroTiers, dtRech, String.Empty)
        End Function

#End Region

        ''' <summary>
        ''' Looks up the row by CodeOctave and returns Nothing when none is found. Otherwise it
        ''' builds a temporary Tiers only to read its NumeroTiers and returns the result of
        ''' LoadTiers, so the returned object comes from the registered callback and that callback
        ''' must be set.
        ''' </summary>
        Public Shared Function LoadTiersCodeBellemex(codeBellemex As String) As Tiers
            Const sp_get_TIERS_CodeOctave_Dernier As String = "dbo.sp_get_TIERS_CodeOctave_Dernier"

            Dim dRow As DataRow = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, sp_get_TIERS_CodeOctave_Dernier,
                New Microsoft.Data.SqlClient.SqlParameter("@CodeOctave", codeBellemex))

            If dRow Is Nothing Then
                Return Nothing
            End If

            Dim temp As New Tiers(dRow, 1)

            Return If(temp Is Nothing, Nothing, LoadTiers(temp.NumeroTiers))
        End Function

#End Region

#Region "Operateurs"

        ''' <summary>
        ''' Nothing equals only Nothing; otherwise the Equals rule applies, so equality means the
        ''' same identifier and the same start date.
        ''' </summary>
        Public Overloads Shared Operator =(obj1 As Tiers, obj2 As Tiers) As Boolean
            If obj1 Is Nothing Then
                Return obj2 Is Nothing
            Else
                Return obj1.Equals(obj2)
            End If
        End Operator

        ''' <summary>
        ''' The exact negation of the = operator in every case.
        ''' </summary>
        Public Overloads Shared Operator <>(obj1 As Tiers, obj2 As Tiers) As Boolean
            If obj1 Is Nothing Then
                Return obj2 IsNot Nothing
            Else
                Return Not obj1.Equals(obj2)
            End If
        End Operator

        ''' <summary>
        ''' A Nothing left operand is less than anything, Nothing included, so Nothing &lt; Nothing
        ''' is True. Otherwise CompareTo decides, and a Nothing right operand counts as an empty
        ''' formatted number.
        ''' </summary>
        Public Overloads Shared Operator <(obj1 As Tiers, obj2 As Tiers) As Boolean
            If obj1 Is Nothing Then
                Return True
            Else
                Return (obj1.CompareTo(obj2) < 0)
            End If
        End Operator

        ''' <summary>
        ''' A Nothing left operand is never greater. A Nothing right operand makes obj1 greater
        ''' whenever its formatted number is non-empty.
        ''' </summary>
        Public Overloads Shared Operator >(obj1 As Tiers, obj2 As Tiers) As Boolean
            If obj1 Is Nothing Then
                Return False
            Else
                Return (obj1.CompareTo(obj2) > 0)
            End If
        End Operator

        ''' <summary>
        ''' A Nothing left operand always gives True, whatever obj2 is.
        ''' </summary>
        Public Overloads Shared Operator <=(obj1 As Tiers, obj2 As Tiers) As Boolean
            If obj1 Is Nothing Then
                Return True
            Else
                Return (obj1.CompareTo(obj2) <= 0)
            End If
        End Operator

        ''' <summary>
        ''' Nothing &gt;= Nothing is True and Nothing &gt;= a Tiers is False; otherwise CompareTo
        ''' decides. Ordering looks only at the formatted number, so &lt;= and &gt;= can both be
        ''' True for two Tiers that = reports as different.
        ''' </summary>
        Public Overloads Shared Operator >=(obj1 As Tiers, obj2 As Tiers) As Boolean
            If obj1 Is Nothing Then
                Return obj2 Is Nothing
            Else
                Return (obj1.CompareTo(obj2) >= 0)
            End If
        End Operator

#End Region

    End Class

End Namespace
