Option Explicit On
Option Infer On
Option Strict On

Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions.Int64Extensions
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports System.Data
Imports System.Runtime.Serialization

Namespace Belterex

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' L'objet BoucleOvinCaprin contient les informations relatives aux bouclage pour
    ''' les animaux ovins et caprins.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <Serializable()>
    Public NotInheritable Class BoucleOvinCaprin
        Inherits DataEntity
        Implements ICopyable(Of BoucleOvinCaprin)

#Region "Constructeurs"
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
        ''' -----------------------------------------------------------------------------
        ''' <summary>Initialize an instance from a new SerializationInfo and StreamingContext
        ''' during the deserialization process.</summary>
        ''' <param name="info">The populated <c>SerializationInfo</c> to deserialize the data from.</param>
        ''' <param name="context">The <c>StreamingContext</c> describing the source and the destination of the serialized stream.</param>
        ''' <remarks>Because we choose to implement custom serialization inside <c>GetObjectData</c>,
        ''' we must also implement a special constructor that the formatter will use to 
        ''' reconstruct this instance from the serialization info. This constructor should
        ''' call the equivalent base class deserialization constructor after reconstructing
        ''' <c>Me</c> from the supplied <c>SerializationInfo</c>.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        <Security.SecurityCritical()> _
        Public Overloads Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            MyBase.InternalSerializeOwnedData(writer, context)
            ' The write order is the wire format. InternalDeserializeOwnedData must read the same
            ' fields in the same order after the base data. Inserting or reordering a field on one
            ' side only shifts every later value.
            writer.WriteOptimized(_NumFichierFabricant)
            writer.WriteOptimized(_PaysRepere)
            writer.WriteOptimized(_NumRepere)
            ' The herd identifier is not a string, so it goes through WriteObject and is read back
            ' with ReadObject and a cast.
            writer.WriteObject(_NumeroCheptel)
            writer.WriteOptimized(_TypeCommande)
            writer.WriteOptimized(_SousTypeCommande)
            writer.WriteOptimized(_TypeRepere)
            writer.WriteOptimized(_PaysOrigine)
            writer.WriteOptimized(_CodeCouleur)
            writer.WriteOptimized(_CodePartieMale)
            writer.WriteOptimized(_CodeProduit)
            writer.WriteOptimized(_LibProduit)
            writer.WriteOptimized(_IndicatifMarquage)
        End Sub
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _NumFichierFabricant = .ReadOptimizedString()
                _PaysRepere = .ReadOptimizedString()
                _NumRepere = .ReadOptimizedString()
                ' The cast must match the type written by WriteObject in
                ' InternalSerializeOwnedData.
                _NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                _TypeCommande = .ReadOptimizedString()
                _SousTypeCommande = .ReadOptimizedString()
                _TypeRepere = .ReadOptimizedString()
                _PaysOrigine = .ReadOptimizedString()
                _CodeCouleur = .ReadOptimizedString()
                _CodePartieMale = .ReadOptimizedString()
                _CodeProduit = .ReadOptimizedString()
                _LibProduit = .ReadOptimizedString()
                _IndicatifMarquage = .ReadOptimizedString()
            End With
        End Sub
#End Region

#Region "ICopyable Support"
        Public Shadows Function Copy() As BoucleOvinCaprin Implements ICopyable(Of BoucleOvinCaprin).Copy
            Return DirectCast(MyBase.CopyCore(), BoucleOvinCaprin)
        End Function
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' Unformatted identity, country and raw number joined by a space.
                ' NumRepereFormatted applies the French grouping instead.
                Return _PaysRepere & " " & _NumRepere
            End Get
        End Property
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Boucles ovines/caprines"
            End Get
        End Property
#End Region

#Region "Variables Privées"
        ''' <summary>
        ''' These fields are set only by FillEntityFromDataRow or by deserialization. No setter
        ''' exists, so an instance is read-only once loaded.
        ''' </summary>
        Private _NumFichierFabricant As String
        Private _PaysRepere As String
        Private _NumRepere As String
        Private _NumeroCheptel As IdentifiantCheptel
        Private _TypeCommande As String
        Private _SousTypeCommande As String
        Private _TypeRepere As String
        Private _PaysOrigine As String
        Private _CodeCouleur As String
        Private _CodePartieMale As String
        Private _CodeProduit As String
        Private _LibProduit As String
        Private _IndicatifMarquage As String
#End Region

#Region "Helper Methods"
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException(NameOf(dRow))
            _NumFichierFabricant = dRow("FicFab").ToString()
            _PaysRepere = dRow("CpRep").ToString()
            _NumRepere = dRow("NumRep").ToString()
            ' The herd identifier is rebuilt from two columns: the country code and the herd
            ' number.
            _NumeroCheptel = New IdentifiantCheptel(dRow("CpCheptel").ToString(), dRow("Cheptel").ToString())
            _TypeCommande = dRow("TyComm").ToString()
            _SousTypeCommande = dRow("SsTyCo").ToString()
            _TypeRepere = dRow("TypRep").ToString()
            ' A database null for origin country or marking indicator becomes an empty string,
            ' never Nothing.
            _PaysOrigine = If(dRow.IsNull("CpOr"), String.Empty, dRow("CpOr").ToString())
            _CodeCouleur = dRow("CodCoul").ToString()
            _CodePartieMale = dRow("CoPaMa").ToString()
            _CodeProduit = dRow("CodPdt").ToString()
            _LibProduit = dRow("LibPdt").ToString()
            _IndicatifMarquage = If(dRow.IsNull("IndicatifFR"), String.Empty, dRow("IndicatifFR").ToString())
        End Sub
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' The reload uses the same five-part key as the full Load: country, number, order
                ' type, order subtype and manufacturer file.
                Return ReadData(_PaysRepere, NumRepere, _TypeCommande, _SousTypeCommande, _NumFichierFabricant)
            End Get
        End Property
#End Region

#Region "Propriétés"
        Public ReadOnly Property NumFichierFabriquant() As String
            Get
                Return _NumFichierFabricant
            End Get
        End Property

        ''' <summary>
        ''' Donne le code pays sur le quel ce bovin est né.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PaysRepere() As String
            Get
                Return _PaysRepere
            End Get
        End Property
        Public ReadOnly Property NumRepere() As String
            Get
                Return _NumRepere
            End Get
        End Property
        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property
        Public ReadOnly Property TypeBoucle() As String
            Get
                ' Concatenates order type and subtype. For example, "I" and "1" give "I1", the
                ' value HasDeuxiemeRepere checks.
                Return _TypeCommande & _SousTypeCommande
            End Get
        End Property
        Public ReadOnly Property TypeCommande() As String
            Get
                Return _TypeCommande
            End Get
        End Property
        Public ReadOnly Property SousTypeCommande() As String
            Get
                Return _SousTypeCommande
            End Get
        End Property
        Public ReadOnly Property TypeRepere() As String
            Get
                Return _TypeRepere
            End Get
        End Property
        Public ReadOnly Property PaysOrigine() As String
            Get
                Return _PaysOrigine
            End Get
        End Property
        Public ReadOnly Property CodeCouleur() As String
            Get
                Return _CodeCouleur
            End Get
        End Property
        Public ReadOnly Property CodePartieMale() As String
            Get
                Return _CodePartieMale
            End Get
        End Property
        Public ReadOnly Property CodeProduit() As String
            Get
                Return _CodeProduit
            End Get
        End Property
        Public ReadOnly Property LibProduit() As String
            Get
                Return _LibProduit
            End Get
        End Property
        Public ReadOnly Property IndicatifMarquage() As String
            Get
                Return _IndicatifMarquage
            End Get
        End Property
        Public ReadOnly Property NumRepereFormatted() As String
            Get
                If String.IsNullOrEmpty(_NumRepere) Then
                    Return String.Empty
                ElseIf _PaysRepere = "FR" Then
                    ' French numbers must be numeric once trimmed, or CLng throws
                    ' InvalidCastException. The mask groups the digits as six then five.
                    Return _PaysRepere & " " & CLng(_NumRepere.Trim()).ToCustomString("000000 00000")
                Else
                    Return _PaysRepere & " " & _NumRepere
                End If
            End Get
        End Property
        Public ReadOnly Property NumOrdre() As String
            Get
                If String.IsNullOrEmpty(_NumRepere) Then
                    Return String.Empty
                ElseIf _PaysRepere = "FR" Then
                    ' Takes everything after the sixth character of the trimmed number. For
                    ' example, "12345678901" gives "78901". A trimmed number of exactly six
                    ' characters gives "", and a shorter one throws ArgumentOutOfRangeException.
                    Return _NumRepere.Trim().Substring(6)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' Calls Cheptel.Load on every access. Nothing is cached here, so callers that read
                ' it repeatedly should keep the result.
                Return Cheptel.Load(_NumeroCheptel)
            End Get
        End Property
        ''' <summary>
        ''' Only "I1" tags get a real answer. Any other type returns UseDefault.
        ''' </summary>
        Public ReadOnly Property HasDeuxiemeRepere() As TriState
            Get
                If TypeBoucle <> "I1" Then Return TriState.UseDefault
                ' Queries the database on each read, looking for an "I"/"2" tag with the same
                ' country and number, without a manufacturer file.
                Dim bouc As BoucleOvinCaprin = BoucleOvinCaprin.Load(_PaysRepere, _NumRepere, "I", "2")
                If bouc Is Nothing Then Return TriState.False
                Return TriState.True
            End Get
        End Property
#End Region

#Region "Fonctions Partagées"

        ''' <summary>
        ''' Permet de charger les informations de boucle vedette provenant de la table [belterex].[TMP_REPOC]
        ''' </summary>
        ''' <param name="codePays">Le code pays du repère à chercher</param>
        ''' <param name="numRepere">Le numéro de repère à chercher</param>
        ''' <param name="typeCommande">Le type de commande du repère à chercher</param>
        ''' <param name="sousTypeCommande">Le sous type de commande du repère à chercher</param>
        ''' <param name="NumFichierFabricant">Le fichier fabriquant du repère à chercher</param>
        ''' <returns>Un <see cref="DataRow">DataRow</see> s'il a été trouvé, ou Nothing sinon.</returns>
        ''' <remarks></remarks>
        Private Shared Function ReadData(ByVal codePays As String, ByVal numRepere As String, ByVal typeCommande As String, ByVal sousTypeCommande As String, ByVal NumFichierFabricant As String) As DataRow
            ' Exact lookup on all five key parts. Returns Nothing when no row matches.
            Return BelterexDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_REPOC", New SqlParameter("@CpRep", codePays), New SqlParameter("@NumRep", numRepere), New SqlParameter("@TyComm", typeCommande), New SqlParameter("@SsTyCo", sousTypeCommande), New SqlParameter("@FicFab", NumFichierFabricant))
        End Function

        ''' <summary>
        ''' Permet de charger toutes les informations d'une boucle vedette et peut donc être utilisé pour remplir un objet de type
        ''' <see cref="Lordaren.Elevage.Objets.Belterex.BoucleOvinCaprin">BoucleOvinCaprin</see>
        ''' </summary>
        ''' <param name="codePays">Le code pays du repère à chercher</param>
        ''' <param name="numRepere">Le numéro de repère à chercher</param>
        ''' <param name="typeCommande">Le type de commande du repère à chercher</param>
        ''' <param name="sousTypeCommande">Le sous type de commande du repère à chercher</param>
        ''' <param name="numFichierFabricant">Le fichier fabriquant du repère à chercher</param>
        ''' <returns>une nouvelle instance d'un objet <see cref="Lordaren.Elevage.Objets.Belterex.BoucleOvinCaprin">BoucleOvinCaprin</see> ou Nothing s'il n'a pas pu être trouvé</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal codePays As String, ByVal numRepere As String, ByVal typeCommande As String, ByVal sousTypeCommande As String, ByVal numFichierFabricant As String) As BoucleOvinCaprin
            ' Wraps the row at position 1 when one is found. Otherwise returns Nothing with no
            ' exception.
            Dim dRow As DataRow = ReadData(codePays, numRepere, typeCommande, sousTypeCommande, numFichierFabricant)
            If dRow IsNot Nothing Then
                Return New BoucleOvinCaprin(dRow, 1)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Permet de charger toutes les informations d'une boucle vedette et peut donc être utilisé pour remplir un objet de type 
        ''' <see cref="Lordaren.Elevage.Objets.Belterex.BoucleOvinCaprin">BoucleOvinCaprin</see> à partir de données récupérées dans la table [belterex].[REPOC]
        ''' </summary>
        ''' <param name="codePays">Le code pays du repère à chercher</param>
        ''' <param name="numRepere">Le numéro de repère à chercher</param>
        ''' <param name="typeCommande">Le type de commande du repère à chercher</param>
        ''' <param name="sousTypeCommande">Le sous type de commande du repère à chercher</param>
        ''' <returns>une nouvelle instance d'un objet <see cref="Lordaren.Elevage.Objets.Belterex.BoucleOvinCaprin">BoucleOvinCaprin</see> ou Nothing s'il n'a pas pu être trouvé</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal codePays As String, ByVal numRepere As String, ByVal typeCommande As String, ByVal sousTypeCommande As String) As BoucleOvinCaprin
            ' Only first-identification ("I") and provisional ("R") orders are accepted. A Nothing
            ' typeCommande compares as "" and is rejected too.
            If typeCommande <> "I" And typeCommande <> "R" Then Throw New ArgumentException("Ce type de recherche n'est valable que pour les repère de première identification et pour les repère provisoires.")
            ' Omits the manufacturer file, so the key is country, number, type and subtype only.
            Dim dRow As DataRow = BelterexDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_REPOC_SansFicFab", New SqlParameter("@CpRep", codePays), New SqlParameter("@NumRep", numRepere), New SqlParameter("@TyComm", typeCommande), New SqlParameter("@SsTyCo", sousTypeCommande))
            If dRow IsNot Nothing Then
                Return New BoucleOvinCaprin(dRow, 1)
            Else
                Return Nothing
            End If
        End Function

#End Region

    End Class 'BoucleOvinCaprin


End Namespace
