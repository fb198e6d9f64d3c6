' Represents one stored address, identified by an owner id, an owner table type and an address
' type. The standard address fields live in an inner GallaTor Adresse object that the IAdresse
' members pass through, while the detailed street, commune, INSEE and CEDEX parts are kept as
' plain strings. An instance is built only from a DataRow returned by the stored procedure that
' ReadData calls, through one of the three Load overloads, or rebuilt by deserialization. The fast
' serializer writes and reads the same fields in one fixed order. The companion collection class
' is a typed list of these addresses that is filled from a query result.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.Extensions

Imports Lordaren.InterServices.Data

Namespace Lordaren.Bellemex.Objets

    ''' <summary>
    ''' Sealed and marked serializable. Its state is set only by FillEntityFromDataRow or
    ''' InternalDeserializeOwnedData, and no member of this class changes it afterwards.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AdresseBellemex
        Inherits GallaTor.Objets.Core.DataEntity
        Implements GallaTor.Objets.Core.IAdresse

#Region " Constructors "

        ''' <summary>
        ''' Owner key, taken from the OctParentId column. Together with _TypeTable and _TypeAdresse
        ''' it forms the key that ReloadDataRow uses and the text that IdentiteEntiteMetier shows.
        ''' </summary>
        Private _OctParentId As String
        Private _TypeTable As BellemexTableType
        Private _TypeAdresse As BellemexAdresseType
        ''' <summary>
        ''' Holds the eight IAdresse fields read from the row. All IAdresse getters and
        ''' CompareAdresse dereference it, so it must be set before any of them is used.
        ''' </summary>
        Private _MyAdresse As GallaTor.Objets.Core.Adresse
        ''' <summary>
        ''' These sixteen strings are never Nothing after FillEntityFromDataRow, because a null
        ''' column becomes String.Empty and any other value is trimmed.
        ''' </summary>
        Private _OctNumVoie As String
        Private _OctRep As String
        Private _OctRepLibelle As String
        Private _OctTypeVoie As String
        Private _OctTypeVoieLibelle As String
        Private _OctIntituleVoie As String
        Private _OctCodeDepartement As String
        Private _OctCommuneEtrangere As String
        Private _OctCommune As String
        Private _OctCommuneLibelle As String
        Private _OctInsee As String
        Private _OctPays As String
        Private _OctCedex As String
        Private _OctCodeCedex As String
        Private _OctCodeCedexLibelle As String
        Private _OctAncienCodeInsee As String

        ''' <summary>
        ''' Private, so callers must go through Load. The row and its position go straight to the
        ''' base constructor, and the row's columns are read in the FillEntityFromDataRow override
        ''' below.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Deserialization constructor required by ISerializable. It only forwards to the base
        ''' class, which owns the fields restored here.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Adds nothing to the base data. The override keeps the same SecurityCritical marking on
        ''' this sealed type.
        ''' </summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data first and then this class's fields, in exactly the order
        ''' InternalDeserializeOwnedData reads them back. To add a field, insert it at the same
        ''' position in both methods, or older streams will be read into the wrong fields.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_OctParentId)
            ' Enums are written as Int32 and cast back on read, so renumbering BellemexTableType or
            ' BellemexAdresseType members changes the meaning of streams already written.
            writer.WriteOptimized(CType(_TypeTable, Int32))
            writer.WriteOptimized(CType(_TypeAdresse, Int32))
            ' The inner address is written as a full object rather than field by field, so the
            ' serializer handles its type and a Nothing value.
            writer.WriteObject(_MyAdresse)

            ' The sixteen detail strings follow in the same order as the field declarations, and
            ' that order must match the reads at the lines below.
            writer.WriteOptimized(_OctNumVoie)
            writer.WriteOptimized(_OctRep)
            writer.WriteOptimized(_OctRepLibelle)
            writer.WriteOptimized(_OctTypeVoie)
            writer.WriteOptimized(_OctTypeVoieLibelle)
            writer.WriteOptimized(_OctIntituleVoie)
            writer.WriteOptimized(_OctCodeDepartement)
            writer.WriteOptimized(_OctCommuneEtrangere)
            writer.WriteOptimized(_OctCommune)
            writer.WriteOptimized(_OctCommuneLibelle)
            writer.WriteOptimized(_OctInsee)
            writer.WriteOptimized(_OctPays)
            writer.WriteOptimized(_OctCedex)
            writer.WriteOptimized(_OctCodeCedex)
            writer.WriteOptimized(_OctCodeCedexLibelle)
            writer.WriteOptimized(_OctAncienCodeInsee)

        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData step by step. Each read takes the next value in the
        ''' stream, so a skipped or reordered read shifts every later field.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                Me._OctParentId = .ReadOptimizedString()
                ' Any Int32 read here is accepted as an enum value, even a number that matches no
                ' declared member.
                Me._TypeTable = CType(.ReadOptimizedInt32(), BellemexTableType)
                Me._TypeAdresse = CType(.ReadOptimizedInt32(), BellemexAdresseType)
                ' The cast fails if the stream holds an object of another type in this position.
                Me._MyAdresse = CType(.ReadObject(), GallaTor.Objets.Core.Adresse)

                Me._OctNumVoie = .ReadOptimizedString()
                Me._OctRep = .ReadOptimizedString()
                Me._OctRepLibelle = .ReadOptimizedString()
                Me._OctTypeVoie = .ReadOptimizedString()
                Me._OctTypeVoieLibelle = .ReadOptimizedString()
                Me._OctIntituleVoie = .ReadOptimizedString()
                Me._OctCodeDepartement = .ReadOptimizedString()
                Me._OctCommuneEtrangere = .ReadOptimizedString()
                Me._OctCommune = .ReadOptimizedString()
                Me._OctCommuneLibelle = .ReadOptimizedString()
                Me._OctInsee = .ReadOptimizedString()
                Me._OctPays = .ReadOptimizedString()
                Me._OctCedex = .ReadOptimizedString()
                Me._OctCodeCedex = .ReadOptimizedString()
                Me._OctCodeCedexLibelle = .ReadOptimizedString()
                Me._OctAncienCodeInsee = .ReadOptimizedString()
            End With

        End Sub

#End Region

#Region " Data Entity Implementation "

        ''' <summary>
        ''' The recipient lines are the only IAdresse members that change the inner value: every
        ''' asterisk is removed. For example, "*DURAND SA*" becomes "DURAND SA". The other getters
        ''' return the inner value as it is.
        ''' </summary>
        Public ReadOnly Property Destinataire1() As String Implements GallaTor.Objets.Core.IAdresse.Destinataire1
            Get
                Return Me._MyAdresse.Destinataire1.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property Destinataire2() As String Implements GallaTor.Objets.Core.IAdresse.Destinataire2
            Get
                Return Me._MyAdresse.Destinataire2.Replace("*", "")
            End Get
        End Property

        ''' <summary>
        ''' From here on, each IAdresse property simply forwards to _MyAdresse, so formatting and
        ''' empty-value behaviour are those of the GallaTor Adresse class.
        ''' </summary>
        Public ReadOnly Property ComplementAdresse() As String Implements GallaTor.Objets.Core.IAdresse.ComplementAdresse
            Get
                Return Me._MyAdresse.ComplementAdresse
            End Get
        End Property

        Public ReadOnly Property AdresseVoie() As String Implements GallaTor.Objets.Core.IAdresse.AdresseVoie
            Get
                Return Me._MyAdresse.AdresseVoie
            End Get
        End Property

        Public ReadOnly Property DistributionSpeciale() As String Implements GallaTor.Objets.Core.IAdresse.DistributionSpeciale
            Get
                Return Me._MyAdresse.DistributionSpeciale
            End Get
        End Property

        Public ReadOnly Property CodePostal() As String Implements GallaTor.Objets.Core.IAdresse.CodePostal
            Get
                Return Me._MyAdresse.CodePostal
            End Get
        End Property

        Public ReadOnly Property Commune() As String Implements GallaTor.Objets.Core.IAdresse.Commune
            Get
                Return Me._MyAdresse.Commune
            End Get
        End Property

        Public ReadOnly Property CodePostalCommune() As String Implements GallaTor.Objets.Core.IAdresse.CodePostalCommune
            Get
                Return Me._MyAdresse.CodePostalCommune
            End Get
        End Property

        Public ReadOnly Property Pays() As String Implements GallaTor.Objets.Core.IAdresse.Pays
            Get
                Return Me._MyAdresse.Pays
            End Get
        End Property

        ''' <summary>
        ''' The row read in FillEntityFromDataRow has no telephone, fax, mail or contact column, so
        ''' these values are whatever the newly created inner Adresse holds for them.
        ''' </summary>
        Public ReadOnly Property Telephone1() As String Implements GallaTor.Objets.Core.IAdresse.Telephone1
            Get
                Return Me._MyAdresse.Telephone1
            End Get
        End Property

        Public ReadOnly Property Telephone1Formatted() As String Implements GallaTor.Objets.Core.IAdresse.Telephone1Formatted
            Get
                Return Me._MyAdresse.Telephone1Formatted
            End Get
        End Property

        Public ReadOnly Property Telephone2() As String Implements GallaTor.Objets.Core.IAdresse.Telephone2
            Get
                Return Me._MyAdresse.Telephone2
            End Get
        End Property

        Public ReadOnly Property Telephone2Formatted() As String Implements GallaTor.Objets.Core.IAdresse.Telephone2Formatted
            Get
                Return Me._MyAdresse.Telephone2Formatted
            End Get
        End Property

        Public ReadOnly Property Fax() As String Implements GallaTor.Objets.Core.IAdresse.Fax
            Get
                Return Me._MyAdresse.Fax
            End Get
        End Property

        Public ReadOnly Property FaxFormatted() As String Implements GallaTor.Objets.Core.IAdresse.FaxFormatted
            Get
                Return Me._MyAdresse.FaxFormatted
            End Get
        End Property

        Public ReadOnly Property Mail() As String Implements GallaTor.Objets.Core.IAdresse.Mail
            Get
                Return Me._MyAdresse.Mail
            End Get
        End Property

        Public ReadOnly Property AdresseSeuleFormatted() As String Implements GallaTor.Objets.Core.IAdresse.AdresseSeuleFormatted
            Get
                Return Me._MyAdresse.AdresseSeuleFormatted
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteFormatted() As String Implements GallaTor.Objets.Core.IAdresse.AdresseCompleteFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteFormatted
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteAvecPaysFormatted() As String Implements GallaTor.Objets.Core.IAdresse.AdresseCompleteAvecPaysFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteAvecPaysFormatted
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteTelFaxFormatted() As String Implements GallaTor.Objets.Core.IAdresse.AdresseCompleteTelFaxFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteTelFaxFormatted
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteAvecPaysTelFaxFormatted() As String Implements GallaTor.Objets.Core.IAdresse.AdresseCompleteAvecPaysTelFaxFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteAvecPaysTelFaxFormatted
            End Get
        End Property

        Public ReadOnly Property NomContact() As String Implements GallaTor.Objets.Core.IAdresse.NomContact
            Get
                Return Me._MyAdresse.NomContact
            End Get
        End Property

        Public ReadOnly Property TelephonesFaxFormatted() As String Implements GallaTor.Objets.Core.IAdresse.TelephonesFaxFormatted
            Get
                Return Me._MyAdresse.TelephonesFaxFormatted
            End Get
        End Property

        Public ReadOnly Property TelephonesFormatted() As String Implements GallaTor.Objets.Core.IAdresse.TelephonesFormatted
            Get
                Return Me._MyAdresse.TelephonesFormatted
            End Get
        End Property

        ''' <summary>
        ''' Compares through the inner address only, so the detail fields such as CodeCommune, Insee
        ''' or Cedex play no part in the result.
        ''' </summary>
        Public Function CompareAdresse(ByVal otherAdresse As GallaTor.Objets.Core.IAdresse) As Boolean Implements GallaTor.Objets.Core.IAdresse.CompareAdresse
            Return Me._MyAdresse.CompareAdresse(otherAdresse)
        End Function

        ''' <summary>
        ''' A fixed label for this entity kind, alongside IdentiteEntiteMetier, which names the
        ''' particular record.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Adresse BELLEMEX"
            End Get
        End Property

        ''' <summary>
        ''' Formats the three key parts with invariant culture and shows the enums as numbers. For
        ''' example, ParentId "E001" with TypeTable value 2 and TypeAdresse value 1 gives
        ''' "E001-2-1".
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return "{0}-{1}-{2}".ToFormatInvariant(Me.ParentId, CInt(Me.TypeTable), CInt(Me.TypeAdresse))
            End Get
        End Property

#End Region

#Region " Data Access "

        ''' <summary>
        ''' Called with a row from the stored procedure. TypeTable and TypeAdresse are cast straight
        ''' from the row without a null check, so a DBNull in either column throws an
        ''' InvalidCastException. Every other column is trimmed, and a null becomes String.Empty.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            Me._OctParentId = dRow("OctParentId").ToString().Trim()
            Me._TypeTable = CType(dRow("TypeTable"), BellemexTableType)
            Me._TypeAdresse = CType(dRow("TypeAdresse"), BellemexAdresseType)
            ' A new inner address is created on each fill, so reloading never keeps values from an
            ' earlier row.
            Me._MyAdresse = New GallaTor.Objets.Core.Adresse()
            If (Not dRow.IsNull("OctDestinataire1")) Then
                Me._MyAdresse.SetDestinataire1(dRow("OctDestinataire1").ToString().Trim())
            Else
                Me._MyAdresse.SetDestinataire1(String.Empty)
            End If
            If (Not dRow.IsNull("OctDestinataire2")) Then
                Me._MyAdresse.SetDestinataire2(dRow("OctDestinataire2").ToString().Trim())
            Else
                Me._MyAdresse.SetDestinataire2(String.Empty)
            End If
            If (Not dRow.IsNull("OctCpltAdr")) Then
                Me._MyAdresse.SetComplementAdresse(dRow("OctCpltAdr").ToString().Trim())
            Else
                Me._MyAdresse.SetComplementAdresse(String.Empty)
            End If
            ' The street and commune columns are named Adresse and Commune, without the Oct
            ' prefix. These are the values shown through IAdresse. OctCommune is a separate column
            ' that feeds CodeCommune.
            If (Not dRow.IsNull("Adresse")) Then
                Me._MyAdresse.SetAdresseVoie(dRow("Adresse").ToString().Trim())
            Else
                Me._MyAdresse.SetAdresseVoie(String.Empty)
            End If
            If (Not dRow.IsNull("OctDistSpec")) Then
                Me._MyAdresse.SetDistributionSpeciale(dRow("OctDistSpec").ToString().Trim())
            Else
                Me._MyAdresse.SetDistributionSpeciale(String.Empty)
            End If
            If (Not dRow.IsNull("OctCP")) Then
                Me._MyAdresse.SetCodePostal(dRow("OctCP").ToString().Trim())
            Else
                Me._MyAdresse.SetCodePostal(String.Empty)
            End If
            If (Not dRow.IsNull("Commune")) Then
                Me._MyAdresse.SetCommune(dRow("Commune").ToString().Trim())
            Else
                Me._MyAdresse.SetCommune(String.Empty)
            End If
            ' The displayed country comes from OctPaysLibelle, while the OctPays column below
            ' feeds CodePays, so the two can differ in form.
            If (Not dRow.IsNull("OctPaysLibelle")) Then
                Me._MyAdresse.SetPays(dRow("OctPaysLibelle").ToString().Trim())
            Else
                Me._MyAdresse.SetPays(String.Empty)
            End If
            ' Each detail column uses the same rule as the inner fields: null gives String.Empty,
            ' and anything else is converted to text and trimmed.
            Me._OctNumVoie = If(dRow.IsNull("OctNumVoie"), String.Empty, dRow("OctNumVoie").ToString().Trim())
            Me._OctRep = If(dRow.IsNull("OctRep"), String.Empty, dRow("OctRep").ToString().Trim())
            Me._OctRepLibelle = If(dRow.IsNull("OctRepLibelle"), String.Empty, dRow("OctRepLibelle").ToString().Trim())
            Me._OctTypeVoie = If(dRow.IsNull("OctTypeVoie"), String.Empty, dRow("OctTypeVoie").ToString().Trim())
            Me._OctTypeVoieLibelle = If(dRow.IsNull("OctTypeVoieLibelle"), String.Empty, dRow("OctTypeVoieLibelle").ToString().Trim())
            Me._OctIntituleVoie = If(dRow.IsNull("OctIntituleVoie"), String.Empty, dRow("OctIntituleVoie").ToString().Trim())
            Me._OctCodeDepartement = If(dRow.IsNull("OctCodeDepartement"), String.Empty, dRow("OctCodeDepartement").ToString().Trim())
            Me._OctCommuneEtrangere = If(dRow.IsNull("OctCommuneEtrangere"), String.Empty, dRow("OctCommuneEtrangere").ToString().Trim())
            Me._OctCommune = If(dRow.IsNull("OctCommune"), String.Empty, dRow("OctCommune").ToString().Trim())
            Me._OctCommuneLibelle = If(dRow.IsNull("OctCommuneLibelle"), String.Empty, dRow("OctCommuneLibelle").ToString().Trim())
            Me._OctInsee = If(dRow.IsNull("OctInsee"), String.Empty, dRow("OctInsee").ToString().Trim())
            Me._OctPays = If(dRow.IsNull("OctPays"), String.Empty, dRow("OctPays").ToString().Trim())
            Me._OctCedex = If(dRow.IsNull("OctCedex"), String.Empty, dRow("OctCedex").ToString().Trim())
            Me._OctCodeCedex = If(dRow.IsNull("OctCodeCedex"), String.Empty, dRow("OctCodeCedex").ToString().Trim())
            Me._OctCodeCedexLibelle = If(dRow.IsNull("OctCodeCedexLibelle"), String.Empty, dRow("OctCodeCedexLibelle").ToString().Trim())
            Me._OctAncienCodeInsee = If(dRow.IsNull("OctAncienCodeInsee"), String.Empty, dRow("OctAncienCodeInsee").ToString().Trim())

        End Sub

        ''' <summary>
        ''' Reads the row again using this instance's own key. If ParentId is empty, ReadData
        ''' returns Nothing and no query is run.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(Me.ParentId, Me.TypeTable, Me.TypeAdresse)
            End Get
        End Property

        ''' <summary>
        ''' The key properties below are read-only. Nothing in this class changes the key after the
        ''' row is loaded.
        ''' </summary>
        Public ReadOnly Property ParentId() As String
            Get
                Return Me._OctParentId
            End Get
        End Property

        Public ReadOnly Property TypeTable() As BellemexTableType
            Get
                Return Me._TypeTable
            End Get
        End Property

        Public ReadOnly Property TypeAdresse() As BellemexAdresseType
            Get
                Return Me._TypeAdresse
            End Get
        End Property

        ''' <summary>
        ''' The detail getters return the stored strings as they are. After a database load these
        ''' are trimmed and never Nothing.
        ''' </summary>
        Public ReadOnly Property NumeroVoie() As String
            Get
                Return Me._OctNumVoie
            End Get
        End Property

        Public ReadOnly Property Repetition() As String
            Get
                Return Me._OctRep
            End Get
        End Property

        Public ReadOnly Property RepetitionLibelle() As String
            Get
                Return Me._OctRepLibelle
            End Get
        End Property

        Public ReadOnly Property TypeVoie() As String
            Get
                Return Me._OctTypeVoie
            End Get
        End Property

        Public ReadOnly Property TypeVoieLibelle() As String
            Get
                Return Me._OctTypeVoieLibelle
            End Get
        End Property

        Public ReadOnly Property IntituleVoie() As String
            Get
                Return Me._OctIntituleVoie
            End Get
        End Property

        Public ReadOnly Property CodeDepartement() As String
            Get
                Return Me._OctCodeDepartement
            End Get
        End Property

        Public ReadOnly Property CommuneEtrangere() As String
            Get
                Return Me._OctCommuneEtrangere
            End Get
        End Property

        ''' <summary>
        ''' Holds the OctCommune column, not the Commune column that backs the IAdresse Commune
        ''' property.
        ''' </summary>
        Public ReadOnly Property CodeCommune() As String
            Get
                Return Me._OctCommune
            End Get
        End Property

        Public ReadOnly Property CommuneLibelle() As String
            Get
                Return Me._OctCommuneLibelle
            End Get
        End Property

        Public ReadOnly Property Insee() As String
            Get
                Return Me._OctInsee
            End Get
        End Property

        ''' <summary>
        ''' Holds the OctPays column. The IAdresse Pays property comes from OctPaysLibelle instead.
        ''' </summary>
        Public ReadOnly Property CodePays() As String
            Get
                Return Me._OctPays
            End Get
        End Property

        Public ReadOnly Property Cedex() As String
            Get
                Return Me._OctCedex
            End Get
        End Property

        Public ReadOnly Property CodeCedex() As String
            Get
                Return Me._OctCodeCedex
            End Get
        End Property

        Public ReadOnly Property CodeCedexLibelle() As String
            Get
                Return Me._OctCodeCedexLibelle
            End Get
        End Property

        Public ReadOnly Property AncienCodeInsee() As String
            Get
                Return Me._OctAncienCodeInsee
            End Get
        End Property

        ''' <summary>
        ''' The single point of database access for this class. A null or empty parentId returns
        ''' Nothing at once, without calling the database. Otherwise the stored procedure is called
        ''' with the three key parts as parameters, and its row, or Nothing, is returned unchanged.
        ''' </summary>
        Private Shared Function ReadData(ByVal parentId As String, ByVal typeTb As BellemexTableType, ByVal typeAdr As BellemexAdresseType) As DataRow
            If (String.IsNullOrEmpty(parentId)) Then Return Nothing

            ' The enum values are passed to SqlParameter directly as parameter values, and the
            ' parameter names must match those declared by the stored procedure.
            Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "octave.sp_get_ADRESSE_pk", _
                                                                    {New Microsoft.Data.SqlClient.SqlParameter("@OctParentId", parentId), _
                                                                     New Microsoft.Data.SqlClient.SqlParameter("@TypeTable", typeTb), _
                                                                     New Microsoft.Data.SqlClient.SqlParameter("@TypeAdresse", typeAdr)})
        End Function

#End Region

#Region " Shared methods "

        ''' <summary>
        ''' Loads the address of a company. Unlike the other two overloads, the key is the company's
        ''' ExternalTableId, not an Id. A null company or a missing row gives Nothing.
        ''' </summary>
        Public Shared Function Load(ent As EntrepriseBellemex, _
                                    ByVal typeadresse As BellemexAdresseType) As AdresseBellemex

            If (ent Is Nothing) Then Return Nothing

            Dim dRow As DataRow = ReadData(ent.ExternalTableId, BellemexTableType.Entreprise, typeadresse)
            ' Row position 1 is passed because the procedure is expected to return a single row
            ' for the full key.
            Return (If(dRow Is Nothing, Nothing, New AdresseBellemex(dRow, 1)))

        End Function

        ''' <summary>
        ''' Same flow as the company overload, keyed by the establishment's Id and the Etablissement
        ''' table type.
        ''' </summary>
        Public Shared Function Load(ByVal etab As Etablissement, _
                                    ByVal typeadresse As BellemexAdresseType) As AdresseBellemex

            If (etab Is Nothing) Then Return Nothing

            Dim dRow As DataRow = ReadData(etab.Id, BellemexTableType.Etablissement, typeadresse)
            Return (If(dRow Is Nothing, Nothing, New AdresseBellemex(dRow, 1)))

        End Function

        ''' <summary>
        ''' Same flow, keyed by the geographic location's Id and the LieuGeographique table type. A
        ''' null argument returns Nothing before any query.
        ''' </summary>
        Public Shared Function Load(lg As LieuGeographique, _
                                    ByVal typeadresse As BellemexAdresseType) As AdresseBellemex

            If (lg Is Nothing) Then Return Nothing

            Dim dRow As DataRow = ReadData(lg.Id, BellemexTableType.LieuGeographique, typeadresse)
            Return (If(dRow Is Nothing, Nothing, New AdresseBellemex(dRow, 1)))

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Typed collection of addresses. The constructor is private, so instances come only from the
    ''' NewInstance factories or from deserialization.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AdresseBellemexCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of AdresseBellemex)

#Region " Constructors "

        Private Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Deserialization constructor. Like the entity, it leaves all restoring to the base
        ''' collection.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Shared Methods "

        ''' <summary>
        ''' Returns an empty collection, which the second overload then fills.
        ''' </summary>
        Public Shared Function NewInstance() As AdresseBellemexCollection
            Return New AdresseBellemexCollection()
        End Function

        ''' <summary>
        ''' Creates an empty collection and hands the query result to the base InitializeCollection,
        ''' so items keep the order in which the enumerable yields them.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of AdresseBellemex)) As AdresseBellemexCollection
            Dim result As AdresseBellemexCollection = NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function

#End Region

    End Class

End Namespace
