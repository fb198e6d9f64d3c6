' Turns one order line, read as a DataRow with fixed column names, into a read-only business
' entity, and carries it through the GallaTor fast serializer. FillEntityFromDataRow is the only
' place fields are loaded from data, and the serialize and deserialize overrides must handle the
' same fields in the same order so that a copy or a round trip gives back the same values. The
' derived marker-number properties split or format the number only when its country is "FR". The
' collection class adds factory methods and a shared count query that reads one scalar from a
' stored procedure instead of loading rows.
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Security.Permissions
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data.SqlServer

Namespace Belterex

    ''' <summary>
    ''' Création : 25/10/2022
    ''' Modification : --
    ''' 
    ''' Objet représentant une ligne de commande issue du répertoire commande du DPP-E
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    <Serializable()>
    Public NotInheritable Class LigneCdeOvinCaprin
        Inherits DataEntity
        Implements ICopyable(Of LigneCdeOvinCaprin)

#Region " Champ privé "

        ''' <summary>
        ''' Built from the CpCheptel and Cheptel columns; IdentiteEntiteMetier and the Cheptel
        ''' property both read it, so it must be set before either is used.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _NumFichierFabricant As String
        Private _TypeCommande As String
        Private _SousTypeCommande As String
        Private _PaysRepere As String
        Private _NumRepere As String
        Private _PaysOrigine As String
        ''' <summary>
        ''' Read with CInt from the Quanti column, so a NULL in that column makes filling throw
        ''' instead of giving 0.
        ''' </summary>
        Private _Quantite As Integer
        ''' <summary>
        ''' Date is a value type, so these three dates are never Nothing; they hold the default Date
        ''' only on an instance whose fields were never filled.
        ''' </summary>
        Private _DtSaisie As Date
        Private _DtValidation As Date
        Private _LibProduit As String
        Private _CdC As String
        Private _DtExpedition As Date
        Private _CodCoul As String
        ''' <summary>
        ''' Written with a plain Write and read with ReadBoolean, unlike the other fields, which use
        ''' the optimized forms.
        ''' </summary>
        Private _Paire As Boolean
        Private _NomFab As String

#End Region
#Region " Constructeurs "

        ''' <summary>
        ''' Private, so code outside this class cannot build a line from an arbitrary row.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow,
                        ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        '----------------------------------------------------------------------
        ' Constructeur requis pour la désérialisation
        '----------------------------------------------------------------------
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Deserialization hands everything to the base, which in turn reaches
            ' InternalDeserializeOwnedData for this class's own fields.
            MyBase.New(info, context)
        End Sub

        '----------------------------------------------------------------------
        ' Code de sérialisation
        '----------------------------------------------------------------------
        <SecurityCritical()>
        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region
        ' SERIALISATION
#Region " Sérialisation "

        '----------------------------------------------------------------------
        ' Implémentation de la sérialisation (ajouter les champs non gérés ici).
        '----------------------------------------------------------------------
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            ' Base data goes first, and InternalDeserializeOwnedData reads the base first too;
            ' swapping that order would shift every field that follows.
            MyBase.InternalSerializeOwnedData(writer, context)
            ' Field order here is the stream format: adding, removing or reordering a field means
            ' making the same change in InternalDeserializeOwnedData, or every later value is read
            ' into the wrong field.
            With writer
                .WriteObject(_NumeroCheptel)
                .WriteOptimized(_NumFichierFabricant)
                .WriteOptimized(_TypeCommande)
                .WriteOptimized(_SousTypeCommande)
                .WriteOptimized(_PaysRepere)
                .WriteOptimized(_NumRepere)
                .WriteOptimized(_PaysOrigine)
                ' The Integer goes through WriteOptimized, which pairs with ReadOptimizedInt32 on
                ' the reading side; the write and read forms must be changed together.
                .WriteOptimized(_Quantite)
                .WriteOptimized(_DtSaisie)
                .WriteOptimized(_DtValidation)
                .WriteOptimized(_LibProduit)
                .WriteOptimized(_CdC)
                .WriteOptimized(_DtExpedition)
                .WriteOptimized(_CodCoul)
                .Write(_Paire)
                .WriteOptimized(_NomFab)
            End With
        End Sub

        '----------------------------------------------------------------------
        ' Implémentation de la désérialisation (ajouter les champs non gérés ici)
        '----------------------------------------------------------------------
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' DirectCast throws InvalidCastException if the stream holds a different type at
                ' this position, which is what happens when the write and read orders drift apart.
                _NumeroCheptel = DirectCast(.ReadObject, IdentifiantCheptel)
                _NumFichierFabricant = .ReadOptimizedString
                _TypeCommande = .ReadOptimizedString
                _SousTypeCommande = .ReadOptimizedString
                _PaysRepere = .ReadOptimizedString
                _NumRepere = .ReadOptimizedString
                _PaysOrigine = .ReadOptimizedString
                _Quantite = .ReadOptimizedInt32
                _DtSaisie = .ReadOptimizedDateTime
                _DtValidation = .ReadOptimizedDateTime
                _LibProduit = .ReadOptimizedString
                _CdC = .ReadOptimizedString
                _DtExpedition = .ReadOptimizedDateTime
                _CodCoul = .ReadOptimizedString
                _Paire = .ReadBoolean
                _NomFab = .ReadOptimizedString
            End With
        End Sub

#End Region
        'DUPLICATION
#Region " Duplication "

        '----------------------------------------------------------------------
        ' Copy doit être redéfinie pour retourner le type de l'objet en cours de copie.
        '----------------------------------------------------------------------
        Public Shadows Function Copy() As LigneCdeOvinCaprin Implements ICopyable(Of LigneCdeOvinCaprin).Copy
            ' CopyCore hands back the copy through the base type, so DirectCast narrows it; this
            ' works because the copy has the runtime type of Me.
            Return DirectCast(MyBase.CopyCore(), LigneCdeOvinCaprin)
        End Function

#End Region

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' Example: herd "FR 12345", file "F01", marker country "FR", number "250012345678"
                ' and product "Boucle" give "FR 12345-F01-FR 250012345678 Boucle"; a Nothing herd
                ' would throw here.
                Return Me._NumeroCheptel.ToString & "-" & Me._NumFichierFabricant & "-" & Me._PaysRepere & " " & Me._NumRepere & " " & Me._LibProduit
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Ligne de commande ovines/caprines"
            End Get
        End Property

        'REMPLISSAGE OBJET METIER

        ''' <summary>
        ''' Remplit l'objet métier avec la Datarow fournie.
        ''' </summary>
        ''' <param name="dRow">Ligne de données permettant de remplir l'objet métier</param>
        ''' <remarks>
        ''' </remarks>
        Protected Overrides Sub FillEntityFromDataRow(dRow As System.Data.DataRow, rowPosition As Integer)

            ' A row is required; without this check the first column access would fail with a less
            ' clear error.
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' The two herd columns are converted with ToString; a DBNull column becomes an empty
            ' string rather than Nothing.
            _NumeroCheptel = New IdentifiantCheptel(dRow("CpCheptel").ToString(), dRow("Cheptel").ToString())
            _NumFichierFabricant = dRow("FicFab").ToString()
            _TypeCommande = dRow("TyComm").ToString()
            _SousTypeCommande = dRow("SsTyCo").ToString()
            _PaysRepere = dRow("CpRep").ToString()
            _NumRepere = dRow("NumRep").ToString()
            ' CpOr is the only column given an explicit NULL test; the other string columns rely
            ' on DBNull.ToString returning an empty string, which gives the same result.
            _PaysOrigine = If(Not dRow.IsNull("CpOr"), dRow("CpOr").ToString(), String.Empty)
            ' CInt, CDate and CBool throw on DBNull, so Quanti, TDSaisie, TDValid, TDExp and Paire
            ' must never be NULL in the source data.
            _Quantite = CInt(dRow("Quanti"))
            _DtSaisie = CDate(dRow("TDSaisie"))
            _DtValidation = CDate(dRow("TDValid"))
            _LibProduit = dRow("LibPdt").ToString()
            _CdC = dRow("CdC").ToString()
            _DtExpedition = CDate(dRow("TDExp"))
            _CodCoul = dRow("CodCoul").ToString()
            _Paire = CBool(dRow("Paire"))
            _NomFab = dRow("NomFab").ToString()

        End Sub

        '--------------------------------------------------------------------
        ' PROPRIETES
        '--------------------------------------------------------------------

        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' No single-row reader exists for this entity, so reload is refused; the Return
                ' Nothing after it only runs if that call returns.
                Me.ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property Cheptel As Cheptel
            Get
                ' Not cached: each read calls Cheptel.Load again and returns whatever it gives, so
                ' callers that use it more than once should keep the result.
                Return Cheptel.Load(_NumeroCheptel)
            End Get
        End Property

        Public ReadOnly Property NumFichierFabriquant As String
            Get
                Return _NumFichierFabricant
            End Get
        End Property

        Public ReadOnly Property TypeCommande As String
            Get
                Return _TypeCommande
            End Get
        End Property

        Public ReadOnly Property SousTypeCommande As String
            Get
                Return _SousTypeCommande
            End Get
        End Property

        Public ReadOnly Property PaysRepere As String
            Get
                Return _PaysRepere
            End Get
        End Property

        Public ReadOnly Property NumRepere As String
            Get
                Return _NumRepere
            End Get
        End Property

        Public ReadOnly Property PaysOrigine As String
            Get
                Return _PaysOrigine
            End Get
        End Property

        Public ReadOnly Property Quantite As Integer
            Get
                Return _Quantite
            End Get
        End Property

        Public ReadOnly Property DateSaisie As Date
            Get
                Return _DtSaisie
            End Get
        End Property

        Public ReadOnly Property DateValidation As Date
            Get
                Return _DtValidation
            End Get
        End Property

        Public ReadOnly Property LibProduit As String
            Get
                Return _LibProduit
            End Get
        End Property

        Public ReadOnly Property CahierDesCharges As String
            Get
                Return _CdC
            End Get
        End Property

        Public ReadOnly Property DateExpedition As Date
            Get
                Return _DtExpedition
            End Get
        End Property

        Public ReadOnly Property CodeCouleur As String
            Get
                Return _CodCoul
            End Get
        End Property

        Public ReadOnly Property Paire As Boolean
            Get
                Return _Paire
            End Get
        End Property

        Public ReadOnly Property NomFabricant As String
            Get
                Return _NomFab
            End Get
        End Property

        Public ReadOnly Property TypeCommandeComplet As String
            Get
                ' VB string concatenation treats Nothing as empty, so type "A" and subtype Nothing
                ' give "A"; type "A" and subtype "B" give "AB".
                Return _TypeCommande & _SousTypeCommande
            End Get
        End Property

        ''' <summary>
        ''' Retourne l'indicatif de marquage qui correspond au numéro de repère hors le pays.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IndicatifMarquage As String
            Get
                Dim numero As String

                ' Nothing and empty are tested before Trim, since Trim on Nothing would throw.
                If String.IsNullOrEmpty(Me._NumRepere) Then
                    numero = String.Empty
                ElseIf (Me._PaysRepere = "FR") Then
                    ' Skips the first character and keeps the next six: a trimmed "012345678901"
                    ' gives "123456". A trimmed number shorter than seven characters makes
                    ' Substring throw.
                    numero = _NumRepere.Trim.Substring(1, 6)
                Else
                    ' Any country other than exactly "FR" (the comparison is case-sensitive)
                    ' yields an empty indicator.
                    numero = String.Empty
                End If

                Return numero

            End Get

        End Property

        Public ReadOnly Property NumRepereFormatted As String
            Get
                Dim numero As String

                If String.IsNullOrEmpty(Me._NumRepere) Then
                    numero = String.Empty
                ElseIf (Me._PaysRepere = "FR") Then
                    ' CLng parses the trimmed number, so non-numeric text makes it throw; the long
                    ' is then formatted with the digit pattern through ToCustomString and prefixed
                    ' with the country and a space.
                    numero = Me._PaysRepere & " " &
                         CLng(_NumRepere.Trim).ToCustomString("000000 00000")
                Else
                    ' Non-FR numbers are neither trimmed nor parsed: "BE" with "  12345" gives "BE
                    ' 12345".
                    numero = Me._PaysRepere & " " & _NumRepere
                End If

                Return numero
            End Get
        End Property

        ''' <summary>
        ''' Dans la mesure où les pouets sont particuliers pour les ovins/caprins, cette donnée est affichée sans séparateurs (donc le numéro renvoyé sera NumIndicatif + NumOrdre).
        ''' La propriété renvoie un numéro SANS ESPACE ni séparateurs.
        ''' </summary>
        ''' <returns>Numéro de marquage ovin/caprin DEFF sans séparateurs</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NumOrdre As String
            Get
                Dim numero As String

                If String.IsNullOrEmpty(Me._NumRepere) Then
                    ' Same empty and country rules as IndicatifMarquage, but only the first
                    ' character is dropped, so this value starts with the same six characters the
                    ' indicator returns.
                    numero = String.Empty
                ElseIf (Me._PaysRepere = "FR") Then
                    ' Everything from the second character of the trimmed number; with a
                    ' 12-character number this is the last 11 characters. An empty trimmed number
                    ' makes Substring throw.
                    numero = _NumRepere.Trim.Substring(1)
                Else
                    numero = String.Empty
                End If

                Return numero

            End Get

        End Property

    End Class

#Region " Collection d'objet métier "

    '----------------------------------------------------------------------
    ' Collection d'objets de type LigneCdeOvinCaprin
    ' Vous ne devriez pas avoir à changer le code de cette classe.
    '----------------------------------------------------------------------

    <Serializable()>
    Public NotInheritable Class LigneCdeOvinCaprinCollection
        Inherits BaseDataEntityCollection(Of LigneCdeOvinCaprin)

#Region " Constructeur "

        ''' <summary>
        ''' Private, so NewInstance is the only way to build an empty collection.
        ''' </summary>
        Private Sub New()
        End Sub

        '----------------------------------------------------------------------
        ' Constructeur requis pour la désérialisation
        '----------------------------------------------------------------------
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        '----------------------------------------------------------------------
        ' Code de sérialisation
        '----------------------------------------------------------------------
        <SecurityCritical()>
        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Constructeur "

        Public Shared Shadows Function NewInstance() As LigneCdeOvinCaprinCollection
            Return New LigneCdeOvinCaprinCollection
        End Function

        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of LigneCdeOvinCaprin)) As LigneCdeOvinCaprinCollection
            Dim col As LigneCdeOvinCaprinCollection = LigneCdeOvinCaprinCollection.NewInstance()
            ' The collection is built empty first and then filled from the query result, so both
            ' NewInstance overloads go through the same private constructor.
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

        ''' <summary>
        ''' Counts order lines for one product over a date range in one department through a stored
        ''' procedure, without building any LigneCdeOvinCaprin.
        ''' </summary>
        Public Shared Function GetCountProduitPeriode(ByVal libProduit As String,
                                          ByVal dtDebutRech As Date,
                                          ByVal dtFinRech As Date,
                                          ByVal dept As GallaTor.Objets.References.Departement) As Integer

            ' @Departement is char(2) and is compared with the first two characters of the herd
            ' number, so the department goes out as its two-digit number ("67", "05").
            Dim rslt As Object = BelterexDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure,
                                                                           "belterex.sp_getcount_COMOC_ProduitPeriode",
                                                                           New SqlParameter("@LibPdt", libProduit),
                                                                           New SqlParameter("@DtDeb", dtDebutRech),
                                                                           New SqlParameter("@DtFin", dtFinRech),
                                                                           New SqlParameter("@Departement", dept.ToNumberString()))

            ' A Nothing scalar is reported as a count of 0; any other result is converted with
            ' CInt.
            If (rslt IsNot Nothing) Then
                Return CInt(rslt)
            Else
                Return 0
            End If
        End Function

    End Class

#End Region

End Namespace
