' Represents one product record for an accounting, read through the muse.sp_get_MS_PRD_Pk stored
' procedure and exposed only through read-only properties. Load gets the establishment code from
' the accounting options in force at the DT_MUSE_ARRET date, reads the row and builds the entity.
' FillEntityFromDataRow copies the columns into private fields and turns three flat groups of
' tariff columns into a TarifProduitMuseCollection. The imputation and the analytic sections are
' loaded on first access, both through the Comptabilite property, and are cached in fields. The
' FastSerializer methods carry every field, including these caches, and must read values in
' exactly the order they are written. A small collection type groups several products.
Imports Microsoft.Data.SqlClient
Imports GallaTor
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports System.Runtime.Serialization
Imports System.Security

Namespace Lordaren.ComptaMuse.Objets

#Region "Entity Class"

    ''' <summary>
    ''' No property has a setter, and both constructors are private. Fields change only through
    ''' FillEntityFromDataRow, deserialization and the lazy loaders below.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ProduitMuse
        Inherits DataEntity

        Implements ICopyable(Of ProduitMuse)

#Region "Proprietes Membres"

        'Propriétés membres
        Private _CdComptabilite As String
        Private _COETAB As String
        Private _COPROD As String
        Private _DECOUR As String
        Private _DELON1 As String
        Private _DELON2 As String
        Private _DELON3 As String
        Private _TYPROD As String
        Private _FASTAT As String
        Private _FATARI As String
        Private _COIMP As String
        Private _GESTOC As String
        Private _REMISA As String
        Private _UNVENT As String
        Private _DADEVE As Integer
        Private _PUDEVE As Decimal
        Private _DALIUT As Integer
        Private _NOIMPU As Integer
        Private _EXDEVA As Integer
        Private _EXFIVA As Integer
        Private _IMPLGA As Integer
        Private _COVALG As String
        Private _PRPECU As String
        Private _COSETV As String
        Private _ANCOPM As String
        ''' <summary>
        ''' Holds one to three tariffs built from the TA1, TA2 and TA3 column groups. After a row
        ''' fill it always holds at least the first one.
        ''' </summary>
        Private _Tarifs As TarifProduitMuseCollection


        'Propriétés cachées
        Private _Imputation As ImputationProduitMuse

        'Sections Analytiques
        Private _SectionsAnalytiques As AnalytiqueProduitMuseCollection
        ''' <summary>
        ''' A separate flag is needed because _SectionsAnalytiques may still be Nothing after a load
        ''' has run. A Nothing test alone could not tell "not loaded" from "loaded, nothing found".
        ''' </summary>
        Private _LoadedSectionsAnalytiques As Boolean = False
        ''' <summary>
        ''' SectionAnalytique returns this value when more than one section is linked. Callers must
        ''' compare the result against this constant before using it as a section code.
        ''' </summary>
        Public Const ErrorMultipleAnalytique As String = "#ERROR-MULTIPLE#"

#End Region

#Region "Constructeurs"


        ''' <summary>
        ''' Called only by Load, which passes position 1. The row and position go straight to the
        ''' DataEntity base constructor.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub


        ''' <summary>
        ''' Required by standard .NET serialization for a Serializable type. Restoring the state is
        ''' left to the base class.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Only forwards to the base implementation and adds nothing of its own to info.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub


        ''' <summary>
        ''' Writes the base data first, then each field in a fixed sequence.
        ''' InternalDeserializeOwnedData reads the same sequence back. Adding, removing, reordering
        ''' or retyping a field on one side without the other shifts every value read after it.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(_COETAB)
            writer.WriteOptimized(_COPROD)
            writer.WriteOptimized(_DECOUR)
            writer.WriteOptimized(_DELON1)
            writer.WriteOptimized(_DELON2)
            writer.WriteOptimized(_DELON3)
            writer.WriteOptimized(_TYPROD)
            writer.WriteOptimized(_FASTAT)
            writer.WriteOptimized(_FATARI)
            writer.WriteOptimized(_COIMP)
            writer.WriteOptimized(_GESTOC)
            writer.WriteOptimized(_REMISA)
            writer.WriteOptimized(_UNVENT)
            ' Integer and decimal fields use the typed WriteOptimized overloads. They must stay
            ' paired with ReadOptimizedInt32 and ReadOptimizedDecimal at the same positions in the
            ' reader.
            writer.WriteOptimized(_DADEVE)
            writer.WriteOptimized(_PUDEVE)
            writer.WriteOptimized(_DALIUT)
            writer.WriteOptimized(_NOIMPU)
            writer.WriteOptimized(_EXDEVA)
            writer.WriteOptimized(_EXFIVA)
            writer.WriteOptimized(_IMPLGA)
            writer.WriteOptimized(_COVALG)
            writer.WriteOptimized(_PRPECU)
            writer.WriteOptimized(_COSETV)
            writer.WriteOptimized(_ANCOPM)
            ' The tariffs and both lazy caches travel as objects. A deserialized instance
            ' therefore keeps whatever imputation or sections were already loaded, instead of
            ' querying again.
            writer.WriteObject(_Tarifs)
            writer.WriteObject(_Imputation)
            writer.WriteObject(_SectionsAnalytiques)
            ' Writing the flag keeps the lazy-load state. A copy whose sections were already
            ' loaded, even as Nothing, will not run the sections query again.
            writer.Write(_LoadedSectionsAnalytiques)

        End Sub


        ''' <summary>
        ''' Base data is read before the fields, mirroring the writer.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _CdComptabilite = .ReadOptimizedString
                _COETAB = .ReadOptimizedString
                _COPROD = .ReadOptimizedString
                _DECOUR = .ReadOptimizedString
                _DELON1 = .ReadOptimizedString
                _DELON2 = .ReadOptimizedString
                _DELON3 = .ReadOptimizedString
                _TYPROD = .ReadOptimizedString
                _FASTAT = .ReadOptimizedString
                _FATARI = .ReadOptimizedString
                _COIMP = .ReadOptimizedString
                _GESTOC = .ReadOptimizedString
                _REMISA = .ReadOptimizedString
                _UNVENT = .ReadOptimizedString
                _DADEVE = .ReadOptimizedInt32
                _PUDEVE = .ReadOptimizedDecimal
                _DALIUT = .ReadOptimizedInt32
                _NOIMPU = .ReadOptimizedInt32
                _EXDEVA = .ReadOptimizedInt32
                _EXFIVA = .ReadOptimizedInt32
                _IMPLGA = .ReadOptimizedInt32
                _COVALG = .ReadOptimizedString
                _PRPECU = .ReadOptimizedString
                _COSETV = .ReadOptimizedString
                _ANCOPM = .ReadOptimizedString
                _Tarifs = CType(.ReadObject, TarifProduitMuseCollection)
                _Imputation = CType(.ReadObject(), ImputationProduitMuse)
                _SectionsAnalytiques = CType(.ReadObject(), AnalytiqueProduitMuseCollection)
                _LoadedSectionsAnalytiques = .ReadBoolean()
            End With
        End Sub

#End Region

#Region "Copy"


        ''' <summary>
        ''' Shadows the base Copy so callers get a ProduitMuse directly. The copying itself is done
        ''' by CopyCore.
        ''' </summary>
        Public Shadows Function Copy() As ProduitMuse Implements ICopyable(Of ProduitMuse).Copy
            Return CType(Me.CopyCore(), ProduitMuse)
        End Function

#End Region

#Region "Proprietes"


        ''' <summary>
        ''' Only the product code is used as the business identity, although the database key also
        ''' includes the accounting code and the establishment code.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return _COPROD
            End Get
        End Property


        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Produit Muse"
            End Get
        End Property


        ''' <summary>
        ''' Text columns go through ToString, so a DBNull becomes an empty string. Numeric columns
        ''' go through CInt or CDec, which throw InvalidCastException on DBNull, so those columns
        ''' must never be null in the procedure result.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            'Remplissage des propriétés membres
            _CdComptabilite = dRow.Item("CdComptabilite").ToString
            _COETAB = dRow.Item("COETAB").ToString
            _COPROD = dRow.Item("COPROD").ToString
            _DECOUR = dRow.Item("DECOUR").ToString
            _DELON1 = dRow.Item("DELON1").ToString
            _DELON2 = dRow.Item("DELON2").ToString
            _DELON3 = dRow.Item("DELON3").ToString
            _TYPROD = dRow.Item("TYPROD").ToString
            _FASTAT = dRow.Item("FASTAT").ToString
            _FATARI = dRow.Item("FATARI").ToString
            _COIMP = dRow.Item("COIMP").ToString
            _GESTOC = dRow.Item("GESTOC").ToString
            _REMISA = dRow.Item("REMISA").ToString
            _UNVENT = dRow.Item("UNVENT").ToString
            _DADEVE = CInt(dRow.Item("DADEVE"))
            _PUDEVE = CDec(dRow.Item("PUDEVE"))
            _DALIUT = CInt(dRow.Item("DALIUT"))
            _NOIMPU = CInt(dRow.Item("NOIMPU"))
            _EXDEVA = CInt(dRow.Item("EXDEVA"))
            _EXFIVA = CInt(dRow.Item("EXFIVA"))
            _IMPLGA = CInt(dRow.Item("IMPLGA"))
            _COVALG = dRow.Item("COVALG").ToString
            _PRPECU = dRow.Item("PRPECU").ToString
            _COSETV = dRow.Item("COSETV").ToString
            _ANCOPM = dRow.Item("ANCOPM").ToString

            'ATTENTION : Les tarifs sont ajoutés dans l'ordre d'apparition dans la base de données et pas dans un ordre logique de date d'effet

            'Init collection 'tarifs
            Dim _PumheHT1, _PumheTTC1 As Decimal
            Dim _PumheHT2, _PumheTTC2 As Decimal
            Dim _PumheHT3, _PumheTTC3 As Decimal

            Dim _DADEVA1, _DADEVA2, _DADEVA3 As Integer

            ' Tariff slot n supplies two amounts, TAnMHT and TAnMTT, plus a TAnDAD value. A TAnDAD
            ' of 0 marks slot 2 or slot 3 as absent.
            _PumheHT1 = CDec(dRow.Item("TA1MHT"))
            _PumheTTC1 = CDec(dRow.Item("TA1MTT"))
            _DADEVA1 = CInt(dRow.Item("TA1DAD"))
            _PumheHT2 = CDec(dRow.Item("TA2MHT"))
            _PumheTTC2 = CDec(dRow.Item("TA2MTT"))
            _DADEVA2 = CInt(dRow.Item("TA2DAD"))
            _PumheHT3 = CDec(dRow.Item("TA3MHT"))
            _PumheTTC3 = CDec(dRow.Item("TA3MTT"))
            _DADEVA3 = CInt(dRow.Item("TA3DAD"))

            _Tarifs = TarifProduitMuseCollection.NewInstance()

            'Creation obligatoire d'au moins 1 tarif
            _Tarifs.Add(New TarifProduitMuse(_DADEVA1, _PumheHT1, _PumheTTC1, _DADEVA2, _DALIUT))

            'Création éventuelle du second tarif
            If _DADEVA2 <> 0 Then
                _Tarifs.Add(New TarifProduitMuse(_DADEVA2, _PumheHT2, _PumheTTC2, _DADEVA3, _DALIUT))
            End If

            'Création éventuelle du troisième tarif
            If _DADEVA3 <> 0 Then
                _Tarifs.Add(New TarifProduitMuse(_DADEVA3, _PumheHT3, _PumheTTC3, 0, _DALIUT))
            End If

            'La clef du comptabilité change la liste des sections analytiques
            _LoadedSectionsAnalytiques = False
        End Sub


        ''' <summary>
        ''' Re-reads the row with the key values captured at the last fill. The establishment code
        ''' therefore stays the one the entity was built with, even if the accounting options have
        ''' changed since.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ProduitMuse.ReadData(_CdComptabilite, _COETAB, _COPROD)
            End Get
        End Property


        'Propriétés primaires

        Public ReadOnly Property CodeComptabilite() As String
            Get
                Return Me._CdComptabilite
            End Get
        End Property


        ''' <summary>
        ''' Looked up on every access and never cached. Returns Nothing when the stored code is
        ''' unknown, and both lazy loaders pass that result straight to their Load methods.
        ''' </summary>
        Public ReadOnly Property Comptabilite() As InterServices.Objets.Comptabilite
            Get
                If InterServices.Objets.Comptabilite.ComptabiliteExists(_CdComptabilite) Then
                    Return InterServices.Objets.Comptabilite.GetComptabilite(_CdComptabilite)
                Else
                    Return Nothing
                End If
            End Get
        End Property


        Public ReadOnly Property CodeEtablissement() As String
            Get
                Return Me._COETAB
            End Get
        End Property


        Public ReadOnly Property CodeProduit() As String
            Get
                Return Me._COPROD
            End Get
        End Property


        Public ReadOnly Property DesignationCourte() As String
            Get
                Return Me._DECOUR
            End Get
        End Property


        Public ReadOnly Property DesignationLongue1() As String
            Get
                Return Me._DELON1
            End Get
        End Property


        Public ReadOnly Property DesignationLongue2() As String
            Get
                Return Me._DELON2
            End Get
        End Property


        Public ReadOnly Property DesignationLongue3() As String
            Get
                Return Me._DELON3
            End Get
        End Property


        Public ReadOnly Property TypeProduit() As String
            Get
                Return Me._TYPROD
            End Get
        End Property


        Public ReadOnly Property FamilleStatistique() As String
            Get
                Return Me._FASTAT
            End Get
        End Property


        Public ReadOnly Property FamilleTarif() As String
            Get
                Return Me._FATARI
            End Get
        End Property


        Public ReadOnly Property CodeImputation() As String
            Get
                Return Me._COIMP
            End Get
        End Property


        Public ReadOnly Property GestionStock() As String
            Get
                Return Me._GESTOC
            End Get
        End Property


        Public ReadOnly Property Remisable() As String
            Get
                Return Me._REMISA
            End Get
        End Property


        Public ReadOnly Property UniteVente() As String
            Get
                Return Me._UNVENT
            End Get
        End Property


        Public ReadOnly Property DateDerniereVente() As Date
            Get
                ' The stored integer is converted with the ToOracleDate extension on each read.
                ' DateLimiteUtilisation, by contrast, is returned as the raw integer.
                Return Me._DADEVE.ToOracleDate
            End Get
        End Property


        Public ReadOnly Property PrixUnitDerniereVente() As Decimal
            Get
                Return Me._PUDEVE
            End Get
        End Property


        Public ReadOnly Property DateLimiteUtilisation() As Integer
            Get
                Return Me._DALIUT
            End Get
        End Property


        Public ReadOnly Property NombreImputations() As Integer
            Get
                Return Me._NOIMPU
            End Get
        End Property


        Public ReadOnly Property ExerciceDebutValidite() As Integer
            Get
                Return Me._EXDEVA
            End Get
        End Property


        Public ReadOnly Property ExerciceFinValidite() As Integer
            Get
                Return Me._EXFIVA
            End Get
        End Property


        Public ReadOnly Property ImportLga() As Integer
            Get
                Return Me._IMPLGA
            End Get
        End Property


        Public ReadOnly Property CodeValLga() As String
            Get
                Return Me._COVALG
            End Get
        End Property


        Public ReadOnly Property ProduitPercu() As String
            Get
                Return Me._PRPECU
            End Get
        End Property


        Public ReadOnly Property CodeSecteurTva() As String
            Get
                Return Me._COSETV
            End Get
        End Property


        Public ReadOnly Property AncienCodeProduit() As String
            Get
                Return Me._ANCOPM
            End Get
        End Property


        Public ReadOnly Property Tarifs() As TarifProduitMuseCollection
            Get
                Return Me._Tarifs
            End Get
        End Property

        Public ReadOnly Property DernierTarif As TarifProduitMuse
            Get
                ' Returns the last tariff added, which follows slot order and not effective date.
                ' A row-filled entity has at least one tariff, so Count - 1 is at least 0 there.
                Return Me._Tarifs.Item(_Tarifs.Count - 1)
            End Get
        End Property

        'Propriétés diverses

        Public ReadOnly Property ImputationMuse() As ImputationProduitMuse
            Get
                ' The Nothing test is both the "not loaded" marker and the load condition.
                If _Imputation Is Nothing Then
                    _Imputation = Objets.ImputationProduitMuse.Load(Me.Comptabilite, _COPROD)
                End If

                Return _Imputation
            End Get
        End Property


        ''' <summary>
        ''' Retourne le compte externe lié à ce produit dans Muse
        ''' </summary>

        Public ReadOnly Property CompteExterne() As String
            Get
                ' Reads ImputationMuse twice. If the first read loaded Nothing, the second read
                ' triggers another load attempt.
                If ImputationMuse Is Nothing Then
                    Return String.Empty
                Else
                    Return ImputationMuse.CompteExterne
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne les sections analytiques liées au produit Muse
        ''' </summary>

        Public ReadOnly Property SectionsAnalytiques() As Objets.AnalytiqueProduitMuseCollection
            Get
                ' Queries at most once per fill. The flag is set even when Load returns Nothing,
                ' so a missing result is not queried again until the next fill or deserialization.
                If _LoadedSectionsAnalytiques = False Then
                    _SectionsAnalytiques = Objets.AnalytiqueProduitMuseCollection.Load(Me.Comptabilite, _COPROD)
                    _LoadedSectionsAnalytiques = True
                End If

                Return _SectionsAnalytiques
            End Get
        End Property

        ''' <summary>
        ''' Retourne la section analytique unique liée au produit Muse
        ''' </summary>

        Public ReadOnly Property SectionAnalytique() As String
            Get
                ' Possible results: no collection or zero items gives an empty string. Exactly one
                ' item gives its section, or an empty string if that item is Nothing. Two or more
                ' items give ErrorMultipleAnalytique.
                If SectionsAnalytiques Is Nothing Then
                    Return String.Empty
                End If

                If SectionsAnalytiques.Count = 0 Then
                    Return String.Empty
                ElseIf SectionsAnalytiques.Count = 1 Then
                    Dim _AnalytiquePrd As Objets.AnalytiqueProduitMuse = SectionsAnalytiques(0)
                    If _AnalytiquePrd Is Nothing Then
                        Return String.Empty
                    Else
                        Return _AnalytiquePrd.SectionAnalytique
                    End If
                Else 'Plus de 1 élément dans la collection 
                    Return ProduitMuse.ErrorMultipleAnalytique
                End If
            End Get
        End Property

#End Region

#Region "Functions"

        ''' <summary>
        ''' Pads CompteExterne on the right with '0' up to nbCar characters. For example, "411" with
        ''' nbCar 6 gives "411000". A longer account is returned unchanged because PadRight never
        ''' truncates, and a negative nbCar makes PadRight throw ArgumentOutOfRangeException.
        ''' </summary>
        Public Function GetCompteExterneFormatted(ByVal nbCar As Integer) As String
            If String.IsNullOrEmpty(CompteExterne) Then
                Return String.Empty
            Else
                Return CompteExterne.PadRight(nbCar, "0"c)
            End If
        End Function

        ''' <summary>
        ''' The search by date is delegated to the collection's own GetTarif. Nothing is returned
        ''' here only when the collection itself is Nothing.
        ''' </summary>
        Public Function GetTarif(ByVal dtRech As Date) As TarifProduitMuse
            If _Tarifs Is Nothing Then
                Return Nothing
            End If

            Return _Tarifs.GetTarif(dtRech)
        End Function

#End Region

#Region "Shared"

        ''' <summary>
        ''' Reads one row by the full three-part key. Load treats a Nothing result as "product not
        ''' found".
        ''' </summary>
        Private Shared Function ReadData(ByVal codeCompta As String, ByVal codeEtablissement As String, ByVal codeProduit As String) As DataRow

            Dim worker As InterServices.Data.InterServicesDataWorker = _
                InterServices.Data.InterServicesDataWorker.NewInstance

            Dim params() As SqlParameter = New SqlParameter() { _
                New SqlParameter("@CdComptabilite", codeCompta), _
                New SqlParameter("@COETAB", codeEtablissement), _
                New SqlParameter("@COPROD", codeProduit)}

            Return worker.GetDataRow(CommandType.StoredProcedure, "muse.sp_get_MS_PRD_Pk", params)
        End Function


        ''' <summary>
        ''' identifiantTechnique is used as the product code. The establishment code comes from the
        ''' options valid at the DT_MUSE_ARRET date, and dtArret.Value throws
        ''' InvalidOperationException when that parameter holds no date.
        ''' </summary>
        Public Shared Function Load(ByVal compta As InterServices.Objets.Comptabilite, ByVal identifiantTechnique As String) As ProduitMuse
            If compta Is Nothing Then Throw New ArgumentNullException("compta")

            Dim dtArret As Date? = InterServices.Objets.RefParamDivers.GetDateParam("DT_MUSE_ARRET")

            Dim options As InterServices.Objets.OptionsComptabilite = compta.GetOptions(dtArret.Value)
            Dim dRow As DataRow = ReadData(compta.IdComptabilite, options.MuseCodeEtablissement, identifiantTechnique)

            If dRow Is Nothing Then
                Return Nothing
            Else
                Return New ProduitMuse(dRow, 1)
            End If
        End Function

#End Region

    End Class

#End Region

#Region "Collection Class"

    ''' <summary>
    ''' The private parameterless constructor forces callers to create collections through
    ''' NewInstance.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ProduitMuseCollection
        Inherits BaseDataEntityCollection(Of ProduitMuse)

#Region "Constructeurs"


        Private Sub New()
            'Ne pas autoriser le constructeur par défaut
        End Sub


        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Serialization"

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Initialisation"


        Public Shared Shadows Function NewInstance() As ProduitMuseCollection
            Return New ProduitMuseCollection
        End Function


        ''' <summary>
        ''' Creates an empty collection, then fills it from the query result through the base
        ''' InitializeCollection.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of ProduitMuse)) As ProduitMuseCollection
            Dim _Collection As ProduitMuseCollection = NewInstance()
            _Collection.InitializeCollection(queryResult)

            Return _Collection
        End Function

#End Region


    End Class

#End Region

End Namespace
