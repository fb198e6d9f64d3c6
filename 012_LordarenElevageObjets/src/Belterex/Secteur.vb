' Represents one agent sector row, holding a sector number, an address, contact details, region
' and status. FillEntityFromDataRow copies the address columns into a SimpleAdresse and the other
' columns into fields, replacing most null columns with empty strings or zero. The ISimpleAdresse
' members delegate to that SimpleAdresse, and some of them strip asterisks from the text.
' Equality, hashing, ToString and the = and <> operators all rest on the sector number. A private
' shared dictionary, loaded once from SecteurCollection on first use, serves GetSecteur and
' SecteurExists.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports System.Collections.Generic
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization
Imports Lordaren.Belterex.Data

Namespace Belterex

    ''' <summary>
    ''' Représente un agent animateur de la Lordaren : secteur laitier ou bovin viande AVEC ou SANS adhérent !.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Secteur
        Inherits DataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of Secteur)
        Implements ISimpleAdresse

#Region "Attributs"
        ''' <summary>L'adresse de l'agent : toujours un secteur AVEC adhérent.</summary>
        Private _MyAdresse As SimpleAdresse
        ''' <summary>
        ''' Sector number, trimmed when read. It drives equality, hashing, ToString and the shared
        ''' dictionary key.
        ''' </summary>
        Private _NumSecteur As String
        Private _Autres As String
        Private _LibSec As String
        Private _Courriel As String
        ''' <summary>
        ''' Value of the Lacto column, or 0 when that column is null.
        ''' </summary>
        Private _Lacto As Integer
        Private _Actif As Boolean
        Private _Region As String
        Private _LibRegion As String
#End Region

#Region "Constructeurs"
        ''' <summary>
        ''' Private. The fields are set by FillEntityFromDataRow and by deserialization, not here.
        ''' </summary>
        Private Sub New(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Égalité"
        ''' <summary>
        ''' Two sectors are equal when their sector numbers are the same text. Any object that is
        ''' not a Secteur, including Nothing, compares unequal.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim autreSecteur As Secteur = TryCast(obj, Secteur)
            If autreSecteur Is Nothing Then Return False
            Return autreSecteur.NumeroSecteur = _NumSecteur
        End Function
        ''' <summary>
        ''' Converts the number text with CInt, so the sector number must be numeric text. Text such
        ''' as "05" and "5" hashes alike while Equals treats them as different, which hashing allows
        ''' because only equal objects need equal codes.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return CInt(Me._NumSecteur)
        End Function

        ''' <summary>
        ''' Returns only the sector number, for example "12".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return NumeroSecteur
        End Function
#End Region

#Region "Serialization"
        <System.Security.SecurityCritical(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data, then the address object, then the scalar fields.
        ''' InternalDeserializeOwnedData must read them back in this same order and with matching
        ''' kinds: object, optimized strings, optimized Int32 and Boolean.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteObject(Me._MyAdresse)
            writer.WriteOptimized(Me._NumSecteur)
            writer.WriteOptimized(Me._Autres)
            writer.WriteOptimized(Me._LibSec)
            writer.WriteOptimized(Me._Courriel)
            writer.WriteOptimized(Me._Lacto)
            writer.Write(Me._Actif)
            writer.WriteOptimized(Me._Region)
            writer.WriteOptimized(Me._LibRegion)
        End Sub
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' ReadObject returns an Object, so the address is cast back to SimpleAdresse
                ' before it is stored.
                Me._MyAdresse = CType(.ReadObject, SimpleAdresse)
                Me._NumSecteur = .ReadOptimizedString()
                Me._Autres = .ReadOptimizedString()
                Me._LibSec = .ReadOptimizedString()
                Me._Courriel = .ReadOptimizedString()
                Me._Lacto = .ReadOptimizedInt32()
                Me._Actif = .ReadBoolean()
                Me._Region = .ReadOptimizedString()
                Me._LibRegion = .ReadOptimizedString()
            End With
        End Sub
#End Region

#Region "ICopyable"
        ''' <summary>
        ''' Returns the base CopyCore result cast to Secteur.
        ''' </summary>
        Public Shadows Function Copy() As Secteur Implements GallaTor.Objets.Core.ICopyable(Of Secteur).Copy
            Return CType(MyBase.CopyCore(), Secteur)
        End Function
#End Region

#Region "Propriétés"

        ''' <summary>
        ''' The business identity is the sector number alone, without the name.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me._NumSecteur
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Secteur CL"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' Each fill starts from a new SimpleAdresse, so no address values survive from an
            ' earlier fill.
            Me._MyAdresse = New SimpleAdresse()

            ' SectCL is trimmed so that space-padded numbers from the database match lookup keys
            ' given without spaces.
            Me._NumSecteur = dRow("SectCL").ToString.Trim
            ' Each optional address column follows the same pattern: a null column becomes an
            ' empty string, so the address holds no Nothing coming from a null column.
            If dRow.IsNull("Civ") = False Then
                Me._MyAdresse.SetCivil(dRow("Civ").ToString())
            Else
                Me._MyAdresse.SetCivil(String.Empty)
            End If
            ' Nom has no null test. A DBNull value still becomes an empty string through ToString.
            Me._MyAdresse.SetNom(dRow("Nom").ToString())
            If dRow.IsNull("Adr1") = False Then
                Me._MyAdresse.SetAdresse1(dRow("Adr1").ToString())
            Else
                Me._MyAdresse.SetAdresse1(String.Empty)
            End If
            If dRow.IsNull("Adr2") = False Then
                Me._MyAdresse.SetAdresse2(dRow("Adr2").ToString())
            Else
                Me._MyAdresse.SetAdresse2(String.Empty)
            End If
            If dRow.IsNull("Copost") = False Then
                Me._MyAdresse.SetCPostal(dRow("Copost").ToString())
            Else
                Me._MyAdresse.SetCPostal(String.Empty)
            End If
            If dRow.IsNull("Commune") = False Then
                Me._MyAdresse.SetCommune(dRow("Commune").ToString())
            Else
                Me._MyAdresse.SetCommune(String.Empty)
            End If
            If dRow.IsNull("Tel1") = False Then
                Me._MyAdresse.SetTel1(dRow("Tel1").ToString())
            Else
                Me._MyAdresse.SetTel1(String.Empty)
            End If
            If dRow.IsNull("Tel2") = False Then
                Me._MyAdresse.SetTel2(dRow("Tel2").ToString())
            Else
                Me._MyAdresse.SetTel2(String.Empty)
            End If
            If dRow.IsNull("Fax") = False Then
                Me._MyAdresse.SetFax(dRow("Fax").ToString())
            Else
                Me._MyAdresse.SetFax(String.Empty)
            End If

            Me._Autres = If(dRow.IsNull("Autres") = False, dRow("Autres").ToString(), String.Empty)
            Me._LibSec = If(dRow.IsNull("Libsec") = False, dRow("Libsec").ToString(), String.Empty)
            Me._Courriel = If(dRow.IsNull("Email") = False, dRow("Email").ToString(), String.Empty)
            ' A null Lacto gives 0. Otherwise the column is converted with CType, so a stored 3
            ' stays 3.
            Me._Lacto = If(dRow.IsNull("Lacto") = False, CType(dRow("Lacto"), Integer), 0)
            ' Actif is read without an IsNull check, so a null value makes CType throw
            ' InvalidCastException. The column must therefore always hold a value.
            Me._Actif = CType(dRow("Actif"), Boolean)
            Me._Region = If(dRow.IsNull("Region") = False, dRow("Region").ToString(), String.Empty)
            Me._LibRegion = If(dRow.IsNull("LibRegion") = False, dRow("LibRegion").ToString(), String.Empty)
        End Sub
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-reads the agent row using the current sector number.
                Return Secteur.ReadData(_NumSecteur)
            End Get
        End Property

        ' Adresse
        Public ReadOnly Property Civilite() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Civilite
            Get
                Return Me._MyAdresse.Civilite
            End Get
        End Property
        Public ReadOnly Property Nom() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Nom
            Get
                ' Asterisks are removed from the name, so "*ABC" becomes "ABC". NomComplet, the
                ' two full formatted addresses and NomContact get the same treatment, but the
                ' single address lines, phones and fax do not.
                Return Me._MyAdresse.Nom.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property NomComplet() As String Implements GallaTor.Objets.Core.ISimpleAdresse.NomComplet
            Get
                Return Me._MyAdresse.NomComplet.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property Adresse1() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Adresse1
            Get
                Return Me._MyAdresse.Adresse1
            End Get
        End Property
        Public ReadOnly Property Adresse2() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Adresse2
            Get
                Return Me._MyAdresse.Adresse2
            End Get
        End Property
        Public ReadOnly Property CodePostal() As String Implements GallaTor.Objets.Core.ISimpleAdresse.CodePostal
            Get
                Return Me._MyAdresse.CodePostal
            End Get
        End Property
        Public ReadOnly Property Commune() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Commune
            Get
                Return Me._MyAdresse.Commune
            End Get
        End Property
        Public ReadOnly Property CodePostalCommuneComplet() As String Implements GallaTor.Objets.Core.ISimpleAdresse.CodePostalCommuneComplet
            Get
                Return Me._MyAdresse.CodePostalCommuneComplet
            End Get
        End Property
        Public ReadOnly Property Telephone1() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Telephone1
            Get
                Return Me._MyAdresse.Telephone1
            End Get
        End Property
        Public ReadOnly Property Telephone1Formatted() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Telephone1Formatted
            Get
                Return Me._MyAdresse.Telephone1Formatted
            End Get
        End Property
        Public ReadOnly Property Telephone2() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Telephone2
            Get
                Return Me._MyAdresse.Telephone2
            End Get
        End Property
        Public ReadOnly Property Telephone2Formatted() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Telephone2Formatted
            Get
                Return Me._MyAdresse.Telephone2Formatted
            End Get
        End Property
        Public ReadOnly Property Fax() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Fax
            Get
                Return Me._MyAdresse.Fax
            End Get
        End Property
        Public ReadOnly Property FaxFormatted() As String Implements GallaTor.Objets.Core.ISimpleAdresse.FaxFormatted
            Get
                Return Me._MyAdresse.FaxFormatted
            End Get
        End Property
        ''' <summary>
        ''' Returns the sector's own Email column rather than a value from the SimpleAdresse.
        ''' </summary>
        Public ReadOnly Property Mail() As String Implements GallaTor.Objets.Core.ISimpleAdresse.Mail
            Get
                Return Me._Courriel
            End Get
        End Property
        Public ReadOnly Property AdresseCompleteFormatted() As String Implements GallaTor.Objets.Core.ISimpleAdresse.AdresseCompleteFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteFormatted.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property AdresseCompleteTelFaxFormatted() As String Implements GallaTor.Objets.Core.ISimpleAdresse.AdresseCompleteTelFaxFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteTelFaxFormatted.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property NomContact() As String Implements GallaTor.Objets.Core.ISimpleAdresse.NomContact
            Get
                Return Me._MyAdresse.NomContact.Replace("*", "")
            End Get
        End Property

        ''' <summary>
        ''' Comparison and conversion to Adresse are delegated unchanged to the SimpleAdresse, so
        ''' asterisks are kept there.
        ''' </summary>
        Public Function CompareAdresse(ByVal otherAdresse As ISimpleAdresse) As Boolean Implements GallaTor.Objets.Core.ISimpleAdresse.CompareAdresse
            Return Me._MyAdresse.CompareAdresse(otherAdresse)
        End Function
        Public Function ToAdresse() As GallaTor.Objets.Core.Adresse Implements GallaTor.Objets.Core.ISimpleAdresse.ToAdresse
            Return Me._MyAdresse.ToAdresse()
        End Function
        Public Function ToAdresse(ByVal pays As String) As GallaTor.Objets.Core.Adresse Implements GallaTor.Objets.Core.ISimpleAdresse.ToAdresse
            Return Me._MyAdresse.ToAdresse(pays)
        End Function

        Public ReadOnly Property NumeroSecteur() As String
            Get
                Return Me._NumSecteur
            End Get
        End Property
        Public ReadOnly Property NumeroControleur() As String
            Get
                ' Prefixes "67" to the sector number, so sector "12" gives "6712".
                Return "67" & Me._NumSecteur
            End Get
        End Property

        Public ReadOnly Property Autres() As String
            Get
                Return Me._Autres
            End Get
        End Property
        Public ReadOnly Property LibelleSecteur() As String
            Get
                Return Me._LibSec
            End Get
        End Property
        Public ReadOnly Property Courriel() As String
            Get
                Return Me._Courriel
            End Get
        End Property
        Public ReadOnly Property Lactocorder() As Integer
            Get
                Return Me._Lacto
            End Get
        End Property
        Public ReadOnly Property Actif() As Boolean
            Get
                Return Me._Actif
            End Get
        End Property
        Public ReadOnly Property Region() As String
            Get
                Return Me._Region
            End Get
        End Property
        Public ReadOnly Property LibelleRegion() As String
            Get
                Return Me._LibRegion
            End Get
        End Property

        Public ReadOnly Property NomControleur() As String
            Get
                ' Joins the civility and the asterisk-free name with a space, then trims. An empty
                ' civility leaves just the name: "" and "ABC" give "ABC".
                Return String.Concat(Civilite, " ", Nom).Trim()
            End Get
        End Property
        Public ReadOnly Property NomControleurComplet() As String
            Get
                ' Sector "12" with civility "M" and name "ABC" gives "12 - M ABC".
                Return Me.NumeroSecteur & " - " & Me.NomControleur
            End Get
        End Property

#End Region

#Region "==/!="
        ''' <summary>
        ''' Nothing on either side gives False, even when both sides are Nothing. Otherwise
        ''' Object.Equals reaches the overridden Equals, which compares sector numbers.
        ''' </summary>
        Public Shared Operator =(ByVal sect1 As Secteur, ByVal sect2 As Secteur) As Boolean
            If sect1 Is Nothing Then Return False
            If sect2 Is Nothing Then Return False
            Return Object.Equals(sect1, sect2)
        End Operator
        ''' <summary>
        ''' Mirrors the = operator: Nothing on either side gives True, and otherwise the result is
        ''' the negation of the sector-number comparison.
        ''' </summary>
        Public Shared Operator <>(ByVal sect1 As Secteur, ByVal sect2 As Secteur) As Boolean
            If sect1 Is Nothing Then Return True
            If sect2 Is Nothing Then Return True
            Return Not Object.Equals(sect1, sect2)
        End Operator
#End Region

#Region "Chargement"
        Private Shared Function ReadData(ByVal numSect As String) As System.Data.DataRow
            Dim workerDB As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Return workerDB.GetDataRow(System.Data.CommandType.StoredProcedure, _
                        "belterex.sp_get_CL_AGTS", _
                        New Microsoft.Data.SqlClient.SqlParameter("@SectCL", numSect))
        End Function

#End Region

#Region "Dictionnaire statique"

        ''' <summary>
        ''' Private index of all sectors by NumeroSecteur, backing the shared GetSecteur and
        ''' SecteurExists lookups.
        ''' </summary>
        <Serializable()> _
        Private NotInheritable Class SecteurDictionary
            Inherits Dictionary(Of String, Secteur)

            Private Sub New()
                MyBase.New()
            End Sub
            ''' <summary>
            ''' Adds each sector under its NumeroSecteur. Dictionary.Add throws ArgumentException if
            ''' two rows share a number, and the enumerator is disposed in Finally either way.
            ''' </summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of Secteur))
                Dim e As IEnumerator(Of Secteur) = Nothing
                Try
                    e = queryResult.GetEnumerator()
                    While e.MoveNext()
                        Dim m As Secteur = e.Current
                        Me.Add(m.NumeroSecteur, m)
                    End While
                Finally
                    If e IsNot Nothing Then e.Dispose()
                End Try
            End Sub
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <System.Security.SecurityCritical(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
            Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            ''' <summary>
            ''' Loads the whole sector collection from the database, with no handler, and indexes
            ''' it.
            ''' </summary>
            Public Shared Function Load() As SecteurDictionary
                Dim miCol As SecteurCollection = SecteurCollection.Load()
                Return New SecteurDictionary(miCol)
            End Function
        End Class

        ''' <summary>
        ''' Shared by every caller and filled only on first access through the Dictionary property.
        ''' Later lookups read that same snapshot.
        ''' </summary>
        Private Shared _DicSecteur As SecteurDictionary
        Private Shared ReadOnly Property Dictionary() As SecteurDictionary
            Get
                If _DicSecteur Is Nothing Then
                    _DicSecteur = SecteurDictionary.Load()
                End If
                Return _DicSecteur
            End Get
        End Property
        ''' <summary>
        ''' Triggers the one-time load if it has not happened yet. An unknown number returns Nothing
        ''' instead of throwing. Keys must match the trimmed text exactly, and a Nothing number
        ''' makes ContainsKey throw ArgumentNullException.
        ''' </summary>
        Public Shared Function GetSecteur(ByVal numSect As String) As Secteur
            If Secteur.Dictionary.ContainsKey(numSect) = False Then Return Nothing
            Return Secteur.Dictionary(numSect)
        End Function
        ''' <summary>
        ''' Same exact-key test as GetSecteur without returning the entity. It also triggers the
        ''' first load.
        ''' </summary>
        Public Shared Function SecteurExists(ByVal numSect As String) As Boolean
            Return Secteur.Dictionary.ContainsKey(numSect)
        End Function

#End Region


    End Class

End Namespace
