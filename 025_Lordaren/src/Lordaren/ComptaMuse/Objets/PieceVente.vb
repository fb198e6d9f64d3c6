Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets


Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' One sales document read from the Muse tables through stored procedures. The constructors are
    ''' private, and the exposed fields are read-only. They are set only by FillEntityFromDataRow
    ''' and InternalDeserializeOwnedData. The RIB is the one related object, and it is fetched on
    ''' first access.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class PieceVente
        Inherits DataEntity
        Implements ICopyable(Of PieceVente)


#Region "Constructors"

        ''' <summary>
        ''' Kept private so that rows are wrapped only through the Load functions of this class.
        ''' </summary>
        Private Sub New(dRow As System.Data.DataRow, rowPosition As Int32)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur utilisé par la plateforme de sérialisation
        ''' </summary>
        ''' <param name="info">Données</param>
        ''' <param name="context">Contexte sérialisation</param>
        ''' <remarks>Ne pas supprimer</remarks>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub


        ''' <summary>
        ''' Implémentation de l'interface ISerializable
        ''' </summary>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub


        ''' <summary>
        ''' Sérialisation des champs propres à l'objet
        ''' </summary>
        ''' <param name="writer">Sérialiseur</param>
        ''' <param name="context"></param>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)

            ' Checked before the base call, so a missing writer fails here with the parameter
            ' name.
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Fields are written in one fixed order, and each WriteOptimized overload is picked by
            ' the field's declared type (String, Int32 or Decimal). InternalDeserializeOwnedData
            ' reads them back by position, with no names or markers. A field added, removed,
            ' retyped or moved here must be changed at the same place there. Otherwise every field
            ' after it is read with the wrong value or the stream cannot be read.
            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(_COETAB)
            writer.WriteOptimized(_COCOMP)
            writer.WriteOptimized(_EXERCI)
            writer.WriteOptimized(_COJOUR)
            writer.WriteOptimized(_NUPIEC)
            writer.WriteOptimized(_DAPIEC)
            writer.WriteOptimized(_DA1ESA)
            writer.WriteOptimized(_TYPIEC)
            writer.WriteOptimized(_CACOCH)
            writer.WriteOptimized(_JOINIT)
            writer.WriteOptimized(_NUFAIN)
            writer.WriteOptimized(_NUFARE)
            writer.WriteOptimized(_NUMEOR)
            writer.WriteOptimized(_NUORIN)
            writer.WriteOptimized(_NUBOJO)
            writer.WriteOptimized(_NATIER)
            writer.WriteOptimized(_COTIER)
            writer.WriteOptimized(_RITIER)
            writer.WriteOptimized(_TAREMI)
            writer.WriteOptimized(_MOPAIE)
            writer.WriteOptimized(_ECHEAN)
            writer.WriteOptimized(_DAECHE)
            writer.WriteOptimized(_CODTVA)
            writer.WriteOptimized(_INEXT)
            writer.WriteOptimized(_NOINTE)
            writer.WriteOptimized(_FACTTC)
            writer.WriteOptimized(_COIMPU)
            writer.WriteOptimized(_COPRES)
            writer.WriteOptimized(_MOHTDE)
            writer.WriteOptimized(_MOTVDE)
            writer.WriteOptimized(_MOTTDE)
            writer.WriteOptimized(_CODEVI)
            writer.WriteOptimized(_TACHAN)
            writer.WriteOptimized(_MOTTEU)
            writer.WriteOptimized(_NUDOSS)
            writer.WriteOptimized(_DENULI)
            writer.WriteOptimized(_NOLIGN)
            writer.WriteOptimized(_FREQUE)
            writer.WriteOptimized(_DADEPA)
            writer.WriteOptimized(_NOFACT)
            writer.WriteOptimized(_RECOND)
            writer.WriteOptimized(_AVANCE)
            writer.WriteOptimized(_INUTIL)
            writer.WriteOptimized(_RESTOC)
            writer.WriteOptimized(_CUMOAV)
            writer.WriteOptimized(_PIEDIT)
            writer.WriteOptimized(_MOACCO)
            writer.WriteOptimized(_COREAC)
            writer.WriteOptimized(_CORETE)
            writer.WriteOptimized(_DESTIN)
            writer.WriteOptimized(_LEACCO)
            writer.WriteOptimized(_NUABOR)
            writer.WriteOptimized(_OBJET1)
            writer.WriteOptimized(_OBJET2)
            writer.WriteOptimized(_OBJET3)
            writer.WriteOptimized(_OBJET4)
            writer.WriteOptimized(_OBJET5)
            writer.WriteOptimized(_PIREEX)
            writer.WriteOptimized(_PODEST)
            writer.WriteOptimized(_PRAREC)
            writer.WriteOptimized(_COCOEX)
            writer.WriteOptimized(_PECSTE)
            writer.WriteOptimized(_DADEPR)
            writer.WriteOptimized(_DAFIPR)
            writer.WriteOptimized(_ACCONT)
            writer.WriteOptimized(_PECDLG)
            writer.WriteOptimized(_NUCHEP)
            writer.WriteOptimized(_RASOTI)
            writer.WriteOptimized(_ADTIE1)
            writer.WriteOptimized(_ADTIE2)
            writer.WriteOptimized(_ADTIE3)
            writer.WriteOptimized(_ADTIE4)
            writer.WriteOptimized(_ADTIE5)
            writer.WriteOptimized(_COPOTI)
            writer.WriteOptimized(_VITIER)
            writer.WriteOptimized(_PATIER)
            writer.WriteOptimized(_NUMBAF)
            ' The load flag travels with the RIB. A copy that already fetched it does not query
            ' again, and one that never fetched it still loads it on first access after being read
            ' back. The flag is written before the object because the reader takes the Boolean
            ' first.
            writer.Write(_Loaded_Rib)
            writer.WriteObject(_Rib)

        End Sub


        ''' <summary>
        ''' Désérialisation des champs propres à l'objet
        ''' </summary>
        ''' <param name="reader">Désérialiseur</param>
        ''' <param name="context"></param>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' Base data is read first because the base class wrote it first in
            ' InternalSerializeOwnedData.
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Each read must match the write at the same position and with the same type.
                ' String fields use ReadOptimizedString, Int32 fields ReadOptimizedInt32 and
                ' Decimal fields ReadOptimizedDecimal. For example, swapping only _EXERCI and
                ' _COJOUR here would read the journal string's bytes as an Int32, and every later
                ' field would be shifted. Streams written before a change to this list cannot be
                ' read after it.
                _CdComptabilite = .ReadOptimizedString()
                _COETAB = .ReadOptimizedString()
                _COCOMP = .ReadOptimizedString()
                _EXERCI = .ReadOptimizedInt32()
                _COJOUR = .ReadOptimizedString()
                _NUPIEC = .ReadOptimizedInt32()
                _DAPIEC = .ReadOptimizedInt32()
                _DA1ESA = .ReadOptimizedInt32()
                _TYPIEC = .ReadOptimizedString()
                _CACOCH = .ReadOptimizedString()
                _JOINIT = .ReadOptimizedString()
                _NUFAIN = .ReadOptimizedInt32()
                _NUFARE = .ReadOptimizedInt32()
                _NUMEOR = .ReadOptimizedInt32()
                _NUORIN = .ReadOptimizedInt32()
                _NUBOJO = .ReadOptimizedInt32()
                _NATIER = .ReadOptimizedString()
                _COTIER = .ReadOptimizedString()
                _RITIER = .ReadOptimizedInt32()
                _TAREMI = .ReadOptimizedDecimal()
                _MOPAIE = .ReadOptimizedString()
                _ECHEAN = .ReadOptimizedInt32()
                _DAECHE = .ReadOptimizedInt32()
                _CODTVA = .ReadOptimizedString()
                _INEXT = .ReadOptimizedString()
                _NOINTE = .ReadOptimizedString()
                _FACTTC = .ReadOptimizedString()
                _COIMPU = .ReadOptimizedString()
                _COPRES = .ReadOptimizedString()
                _MOHTDE = .ReadOptimizedDecimal()
                _MOTVDE = .ReadOptimizedDecimal()
                _MOTTDE = .ReadOptimizedDecimal()
                _CODEVI = .ReadOptimizedString()
                _TACHAN = .ReadOptimizedDecimal()
                _MOTTEU = .ReadOptimizedDecimal()
                _NUDOSS = .ReadOptimizedString()
                _DENULI = .ReadOptimizedInt32()
                _NOLIGN = .ReadOptimizedInt32()
                _FREQUE = .ReadOptimizedString()
                _DADEPA = .ReadOptimizedInt32()
                _NOFACT = .ReadOptimizedInt32()
                _RECOND = .ReadOptimizedString()
                _AVANCE = .ReadOptimizedString()
                _INUTIL = .ReadOptimizedString()
                _RESTOC = .ReadOptimizedString()
                _CUMOAV = .ReadOptimizedDecimal()
                _PIEDIT = .ReadOptimizedString()
                _MOACCO = .ReadOptimizedDecimal()
                _COREAC = .ReadOptimizedString()
                _CORETE = .ReadOptimizedString()
                _DESTIN = .ReadOptimizedString()
                _LEACCO = .ReadOptimizedString()
                _NUABOR = .ReadOptimizedInt32()
                _OBJET1 = .ReadOptimizedString()
                _OBJET2 = .ReadOptimizedString()
                _OBJET3 = .ReadOptimizedString()
                _OBJET4 = .ReadOptimizedString()
                _OBJET5 = .ReadOptimizedString()
                _PIREEX = .ReadOptimizedString()
                _PODEST = .ReadOptimizedString()
                _PRAREC = .ReadOptimizedInt32()
                _COCOEX = .ReadOptimizedString()
                _PECSTE = .ReadOptimizedInt32()
                _DADEPR = .ReadOptimizedInt32()
                _DAFIPR = .ReadOptimizedInt32()
                _ACCONT = .ReadOptimizedString()
                _PECDLG = .ReadOptimizedInt32()
                _NUCHEP = .ReadOptimizedString()
                _RASOTI = .ReadOptimizedString()
                _ADTIE1 = .ReadOptimizedString()
                _ADTIE2 = .ReadOptimizedString()
                _ADTIE3 = .ReadOptimizedString()
                _ADTIE4 = .ReadOptimizedString()
                _ADTIE5 = .ReadOptimizedString()
                _COPOTI = .ReadOptimizedString()
                _VITIER = .ReadOptimizedString()
                _PATIER = .ReadOptimizedString()
                _NUMBAF = .ReadOptimizedString()
                _Loaded_Rib = .ReadBoolean()
                ' The cast requires the serialized object to be a RibMuse or Nothing. _Rib is
                ' Nothing unless LoadRelatedRibMuse ran. After a reload it may still hold the
                ' earlier RIB while the flag is False, and the Rib getter then fetches it again
                ' anyway.
                _Rib = CType(.ReadObject(), RibMuse)
            End With

        End Sub


        ''' <summary>
        ''' Exposes the base CopyCore result typed as PieceVente for ICopyable.
        ''' </summary>
        Public Function Copy() As PieceVente Implements ICopyable(Of PieceVente).Copy
            Return CopyCore()
        End Function


#End Region

#Region "DataEntity implementation"

        ''' <summary>
        ''' Obtient une chaine qui décrit de manière non ambigüe l'objet
        ''' </summary>
        ''' <remarks>A redéfinir obligatoirement dans les classes dérivées</remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' Only the exercise, the journal and the document number are used, joined by
                ' hyphens in that order. The two numbers are passed through ToNumberFixedString
                ' with widths 4 and 7. Two documents that differ only in accounting, establishment
                ' or Muse accounting code give the same string.
                Return Me._EXERCI.ToNumberFixedString(4) & "-" & Me._COJOUR & "-" & Me._NUPIEC.ToNumberFixedString(7)
            End Get
        End Property


        ''' <summary>
        ''' Obtient une chaine décrivant le type de données représentées par cette classe
        ''' </summary>
        ''' <remarks>A redéfinir obligatoirement dans les classes dérivées</remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Pièce de vente Muse"
            End Get
        End Property


#Region "Remplir l'objet depuis une ligne de données lue en base de DD"

        ''' <summary>
        ''' Remplit les propriétés de l'objet à partir d'une ligne lue en base de données de DD 
        ''' </summary>
        ''' <param name="dRow">DataRow à lire</param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(dRow As System.Data.DataRow, rowPosition As Int32)

            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' Each column named here must be present in the row returned by every stored procedure
            ' that feeds this class, or the DataRow indexer throws ArgumentException. String
            ' columns go through ToString, so a DBNull value becomes an empty string and never
            ' Nothing.
            Me._CdComptabilite = dRow("CdComptabilite").ToString
            Me._COETAB = dRow("COETAB").ToString
            Me._COCOMP = dRow("COCOMP").ToString
            ' CType on a boxed column value goes through the Visual Basic conversions, so other
            ' numeric SQL types still convert to Int32 or Decimal. A DBNull value throws
            ' InvalidCastException, and a value beyond the Int32 range throws OverflowException.
            ' Every numeric column read here must therefore come back non-null from each
            ' procedure. A non-integral value is rounded to the nearest even integer, e.g. 2.5
            ' becomes 2 and 3.5 becomes 4.
            Me._EXERCI = CType(dRow("EXERCI"), Int32)
            Me._COJOUR = dRow("COJOUR").ToString
            Me._NUPIEC = CType(dRow("NUPIEC"), Int32)
            Me._DAPIEC = CType(dRow("DAPIEC"), Int32)
            Me._DA1ESA = CType(dRow("DA1ESA"), Int32)
            Me._TYPIEC = dRow("TYPIEC").ToString
            Me._CACOCH = dRow("CACOCH").ToString
            Me._JOINIT = dRow("JOINIT").ToString
            Me._NUFAIN = CType(dRow("NUFAIN"), Int32)
            Me._NUFARE = CType(dRow("NUFARE"), Int32)
            Me._NUMEOR = CType(dRow("NUMEOR"), Int32)
            Me._NUORIN = CType(dRow("NUORIN"), Int32)
            Me._NUBOJO = CType(dRow("NUBOJO"), Int32)
            Me._NATIER = dRow("NATIER").ToString
            Me._COTIER = dRow("COTIER").ToString
            Me._RITIER = CType(dRow("RITIER"), Int32)
            Me._TAREMI = CType(dRow("TAREMI"), Decimal)
            Me._MOPAIE = dRow("MOPAIE").ToString
            Me._ECHEAN = CType(dRow("ECHEAN"), Int32)
            Me._DAECHE = CType(dRow("DAECHE"), Int32)
            Me._CODTVA = dRow("CODTVA").ToString
            Me._INEXT = dRow("INEXT").ToString
            Me._NOINTE = dRow("NOINTE").ToString
            Me._FACTTC = dRow("FACTTC").ToString
            Me._COIMPU = dRow("COIMPU").ToString
            Me._COPRES = dRow("COPRES").ToString
            Me._MOHTDE = CType(dRow("MOHTDE"), Decimal)
            Me._MOTVDE = CType(dRow("MOTVDE"), Decimal)
            Me._MOTTDE = CType(dRow("MOTTDE"), Decimal)
            Me._CODEVI = dRow("CODEVI").ToString
            Me._TACHAN = CType(dRow("TACHAN"), Decimal)
            Me._MOTTEU = CType(dRow("MOTTEU"), Decimal)
            Me._NUDOSS = dRow("NUDOSS").ToString
            Me._DENULI = CType(dRow("DENULI"), Int32)
            Me._NOLIGN = CType(dRow("NOLIGN"), Int32)
            Me._FREQUE = dRow("FREQUE").ToString
            Me._DADEPA = CType(dRow("DADEPA"), Int32)
            Me._NOFACT = CType(dRow("NOFACT"), Int32)
            Me._RECOND = dRow("RECOND").ToString
            Me._AVANCE = dRow("AVANCE").ToString
            Me._INUTIL = dRow("INUTIL").ToString
            Me._RESTOC = dRow("RESTOC").ToString
            Me._CUMOAV = CType(dRow("CUMOAV"), Decimal)
            Me._PIEDIT = dRow("PIEDIT").ToString
            Me._MOACCO = CType(dRow("MOACCO"), Decimal)
            Me._COREAC = dRow("COREAC").ToString
            Me._CORETE = dRow("CORETE").ToString
            Me._DESTIN = dRow("DESTIN").ToString
            Me._LEACCO = dRow("LEACCO").ToString
            Me._NUABOR = CType(dRow("NUABOR"), Int32)
            Me._OBJET1 = dRow("OBJET1").ToString
            Me._OBJET2 = dRow("OBJET2").ToString
            Me._OBJET3 = dRow("OBJET3").ToString
            Me._OBJET4 = dRow("OBJET4").ToString
            Me._OBJET5 = dRow("OBJET5").ToString
            Me._PIREEX = dRow("PIREEX").ToString
            Me._PODEST = dRow("PODEST").ToString
            Me._PRAREC = CType(dRow("PRAREC"), Int32)
            Me._COCOEX = dRow("COCOEX").ToString
            Me._PECSTE = CType(dRow("PECSTE"), Int32)
            Me._DADEPR = CType(dRow("DADEPR"), Int32)
            Me._DAFIPR = CType(dRow("DAFIPR"), Int32)
            Me._ACCONT = dRow("ACCONT").ToString
            Me._PECDLG = CType(dRow("PECDLG"), Int32)
            Me._NUCHEP = dRow("NUCHEP").ToString
            Me._RASOTI = dRow("RASOTI").ToString
            Me._ADTIE1 = dRow("ADTIE1").ToString
            Me._ADTIE2 = dRow("ADTIE2").ToString
            Me._ADTIE3 = dRow("ADTIE3").ToString
            Me._ADTIE4 = dRow("ADTIE4").ToString
            Me._ADTIE5 = dRow("ADTIE5").ToString
            Me._COPOTI = dRow("COPOTI").ToString
            Me._VITIER = dRow("VITIER").ToString
            Me._PATIER = dRow("PATIER").ToString
            Me._NUMBAF = dRow("NUMBAF").ToString

            ' The flag is cleared on every fill, including the one done through ReloadDataRow. The
            ' next read of Rib then queries again for the current row instead of returning the RIB
            ' fetched before. _Rib itself is left as is and is replaced on that next read.
            Me._Loaded_Rib = False

        End Sub


#End Region

#End Region

#Region "Rechargement de données"

        Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
            Get
                ' Reload uses the same six-part key as the primary-key loaders, taken from the
                ' current field values. It always goes through muse.sp_get_MS_PVE_Pk, even when
                ' the object was first loaded by BAF number or by external reference.
                Return PieceVente.ReadData(Me._CdComptabilite, Me._COETAB, Me._COCOMP, Me._EXERCI, Me._COJOUR, Me._NUPIEC)
            End Get
        End Property


#End Region

        Private Shared Function ReadData(codeCompta As String, codeEtablissement As String, codecomptabilite As String,
                                         exercice As Int32, codeJournal As String, numPiece As Int32) As System.Data.DataRow
            ' The parameter names must match those declared by muse.sp_get_MS_PVE_Pk. The
            ' accounting id goes to @CdComptabilite and the Muse accounting code to @COCOMP. Both
            ' are String arguments, so swapping them at a call site compiles without error.
            Dim prms = New Microsoft.Data.SqlClient.SqlParameter() {New Microsoft.Data.SqlClient.SqlParameter("@CdComptabilite", codeCompta),
                                                                    New Microsoft.Data.SqlClient.SqlParameter("@COETAB", codeEtablissement),
                                                                    New Microsoft.Data.SqlClient.SqlParameter("@COCOMP", codecomptabilite),
                                                                    New Microsoft.Data.SqlClient.SqlParameter("@EXERCI", exercice),
                                                                    New Microsoft.Data.SqlClient.SqlParameter("@COJOUR", codeJournal),
                                                                    New Microsoft.Data.SqlClient.SqlParameter("@NUPIEC", numPiece)}

            ' Callers treat a Nothing row as "not found" and return Nothing instead of throwing.
            Return InterServicesDataWorker.NewInstance.GetDataRow(System.Data.CommandType.StoredProcedure, "muse.sp_get_MS_PVE_Pk", prms)
        End Function


#Region "Chargement"

        ''' <summary>
        ''' Charge une écriture simple comptable stockée dans Muse
        ''' </summary>
        ''' <param name="compta">Comptabilité</param>
        ''' <param name="codecomptabilite">Code comptabilité muse</param>
        ''' <param name="exercice">Exercice</param>
        ''' <param name="codeJournal">Journal</param>
        ''' <param name="numPiece">Numéro de pièce</param>
        ''' <returns>Objet construit ou Nothing si la ligne n'existe pas en base de données</returns>
        ''' <remarks></remarks>
        Public Shared Function Load(compta As Lordaren.InterServices.Objets.Comptabilite, codecomptabilite As String, exercice As Int32,
                                    codeJournal As String, numPiece As Int32) As PieceVente

            ' Only compta is checked; the Muse accounting code and the journal go to the procedure
            ' as given.
            If compta Is Nothing Then
                Throw New ArgumentNullException("compta")
            End If

            ' Nullable.Value throws InvalidOperationException when the DT_MUSE_ARRET parameter has
            ' no value, so this overload needs that parameter to be set. The options are taken for
            ' that date, and they supply the Muse establishment code used in the key.
            Dim dDebutExploitation? = RefParamDivers.GetDateParam("DT_MUSE_ARRET")
            Dim options As OptionsComptabilite = compta.GetOptions(dDebutExploitation.Value)

            ' The establishment code comes from the options, not from the caller. The accounting
            ' id is sent as the first key part.
            Dim dRow As System.Data.DataRow = PieceVente.ReadData(compta.IdComptabilite, options.MuseCodeEtablissement, codecomptabilite, exercice, codeJournal, numPiece)

            If dRow IsNot Nothing Then
                ' Every loader builds the object from a single row and passes position 1.
                Return New PieceVente(dRow, 1)
            End If

            Return Nothing
        End Function


        ''' <summary>
        ''' Charge un écriture comptable stockée dans Muse
        ''' </summary>
        ''' <param name="compta">Comptabilité</param>
        ''' <param name="liqu">Liquidation Muse</param>
        ''' <returns>Objet construit ou Nothing si la ligne n'existe pas en base de données</returns>
        ''' <remarks></remarks>
        Public Shared Function Load(compta As Lordaren.InterServices.Objets.Comptabilite, liqu As BaseLiquidationMuse) As PieceVente

            ' Both arguments are required. liqu is checked first, so when both are Nothing the
            ' exception names liqu.
            If liqu Is Nothing Then
                Throw New ArgumentNullException("liqu")
            End If
            If compta Is Nothing Then
                Throw New ArgumentNullException("compta")
            End If

            ' This overload takes the whole key, including the establishment code, from the
            ' liquidation. Unlike the other Load, it does not read DT_MUSE_ARRET or the accounting
            ' options. The liquidation's properties are passed to the procedure without checks.
            Dim dRow As System.Data.DataRow = PieceVente.ReadData(compta.IdComptabilite, liqu.CodeEtablissement, liqu.CodeComptabiliteMuse, liqu.ExerciceMuse, liqu.JournalLiquidation, liqu.NumeroPieceVente)

            If dRow IsNot Nothing Then
                Return New PieceVente(dRow, 1)
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' cleRdo goes to the procedure unchecked. A Nothing result means no row matched that
        ''' reference.
        ''' </summary>
        Public Shared Function LoadFactureBellemexCleRdo(cleRdo As String) As PieceVente

            Dim prms = New Microsoft.Data.SqlClient.SqlParameter() {New Microsoft.Data.SqlClient.SqlParameter("@OppCleRdo", cleRdo)}

            ' Note : le RDOFACENTETE est supposé unique par OppCleRdo (le champ n'est pas renseigné pour d'autres opérations)
            Dim dRow As System.Data.DataRow = InterServicesDataWorker.NewInstance.GetDataRow(System.Data.CommandType.StoredProcedure,
                                                                                             "muse.sp_get_MS_PVE_Bellemex_OppCleRdo",
                                                                                             prms)

            If dRow IsNot Nothing Then
                Return New PieceVente(dRow, 1)
            End If

            Return Nothing

        End Function



        ''' <summary>
        ''' Retourne la 1ère écriture comptable correspondante à un n° de fichier BAF
        ''' </summary>
        ''' <param name="numBaf"></param>
        ''' <param name="codeJournal"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadNumBaf(numBaf As String, codeJournal As String) As PieceVente

            Dim prms = New Microsoft.Data.SqlClient.SqlParameter() {New Microsoft.Data.SqlClient.SqlParameter("@NUMBAF", numBaf),
                                                                    New Microsoft.Data.SqlClient.SqlParameter("@COJOUR", codeJournal)}

            Dim dRow As System.Data.DataRow = InterServicesDataWorker.NewInstance.GetDataRow(System.Data.CommandType.StoredProcedure,
                                                                                             "muse.sp_get_MS_PVE_NumBaf",
                                                                                             prms)

            If dRow IsNot Nothing Then
                Return New PieceVente(dRow, 1)
            End If

            Return Nothing

        End Function


#End Region


#Region "Propriétés"

        ''' <summary>
        ''' Code comptabilité MUSE
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _CdComptabilite As String
        Public ReadOnly Property CodeComptabilite As String
            Get
                Return Me._CdComptabilite
            End Get
        End Property

        Public ReadOnly Property Comptabilite As Lordaren.InterServices.Objets.Comptabilite
            Get
                ' The accounting is resolved on each read, is not cached and is not serialized. An
                ' unknown code yields Nothing before GetComptabilite is called.
                If Not Lordaren.InterServices.Objets.Comptabilite.ComptabiliteExists(Me._CdComptabilite) Then Return Nothing
                Return Lordaren.InterServices.Objets.Comptabilite.GetComptabilite(Me._CdComptabilite)
            End Get
        End Property

        ''' <summary>
        ''' Code Etablissement
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _COETAB As String
        Public ReadOnly Property CodeEtablissement As String
            Get
                Return Me._COETAB
            End Get
        End Property

        ''' <summary>
        ''' Code comptabilité
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _COCOMP As String
        Public ReadOnly Property CodeComptabiliteMuse As String
            Get
                Return Me._COCOMP
            End Get
        End Property

        ''' <summary>
        ''' Exercice
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _EXERCI As Int32
        Public ReadOnly Property Exercice As Int32
            Get
                Return Me._EXERCI
            End Get
        End Property

        ''' <summary>
        ''' Journal
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _COJOUR As String
        Public ReadOnly Property CodeJournal As String
            Get
                Return Me._COJOUR
            End Get
        End Property

        ''' <summary>
        ''' Numéro de pièce
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUPIEC As Int32
        Public ReadOnly Property NumeroPiece As Int32
            Get
                Return Me._NUPIEC
            End Get
        End Property

        ''' <summary>
        ''' Date de la pièce
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _DAPIEC As Int32
        Public ReadOnly Property DatePiece As Date
            Get
                ' The raw Int32 is what is stored and serialized; the conversion to Date runs on
                ' every read. The other date properties behave the same way.
                Return Me._DAPIEC.ToOracleDate(True)
            End Get
        End Property

        ''' <summary>
        ''' Date de création de la 1ere écriture
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _DA1ESA As Int32
        Public ReadOnly Property DatePremiereSaisie As Date
            Get
                Return Me._DA1ESA.ToOracleDate(True)
            End Get
        End Property

        ''' <summary>
        ''' Type de la pièce
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _TYPIEC As String
        Public ReadOnly Property TypePiece As String
            Get
                Return Me._TYPIEC
            End Get
        End Property

        ''' <summary>
        ''' Case à cocher (solde) 1 ou 0
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _CACOCH As String
        Public ReadOnly Property CaseACocher As String
            Get
                Return Me._CACOCH
            End Get
        End Property

        ''' <summary>
        ''' Journal initial. (FALI seulement)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _JOINIT As String
        Public ReadOnly Property JournalInitial As String
            Get
                Return Me._JOINIT
            End Get
        End Property

        ''' <summary>
        ''' N° de la facture initiale (FALI seulement)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUFAIN As Int32
        Public ReadOnly Property NumeroFactInitiale As Int32
            Get
                Return Me._NUFAIN
            End Get
        End Property

        ''' <summary>
        ''' N° de la facture Régie (FVTE seulement)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUFARE As Int32
        Public ReadOnly Property NumeroFactRegie As Int32
            Get
                Return Me._NUFARE
            End Get
        End Property

        ''' <summary>
        ''' N° de l’OR lié à une FALI, FVTE ou FANA (FPRO seulement)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUMEOR As Int32
        Public ReadOnly Property NumeroOR As Int32
            Get
                Return Me._NUMEOR
            End Get
        End Property

        ''' <summary>
        ''' N° de l’OR lié à une FALI
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUORIN As Int32
        Public ReadOnly Property NumeroORInitial As Int32
            Get
                Return Me._NUORIN
            End Get
        End Property

        ''' <summary>
        ''' Numero du bordereau de Journal de banque
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUBOJO As Int32
        Public ReadOnly Property NumeroBordereauJournal As Int32
            Get
                Return Me._NUBOJO
            End Get
        End Property

        ''' <summary>
        ''' Nature du tiers
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NATIER As String
        Public ReadOnly Property NatureTiers As String
            Get
                Return Me._NATIER
            End Get
        End Property

        ''' <summary>
        ''' Code tiers de la pièce
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _COTIER As String
        Public ReadOnly Property CodeTiers As String
            Get
                Return Me._COTIER
            End Get
        End Property

        ''' <summary>
        ''' N° de RIB du tiers
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _RITIER As Int32
        Public ReadOnly Property RibTiers As Int32
            Get
                Return Me._RITIER
            End Get
        End Property

        ''' <summary>
        ''' Taux de remise case à cocher dans écran factures diverses
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _TAREMI As Decimal
        Public ReadOnly Property TauxRemise As Decimal
            Get
                Return Me._TAREMI
            End Get
        End Property

        ''' <summary>
        ''' Mode de paiement
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _MOPAIE As String
        Public ReadOnly Property ModePaiement As String
            Get
                Return Me._MOPAIE
            End Get
        End Property

        ''' <summary>
        ''' Echéance (nombre de mois ajouté à la date de DD)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _ECHEAN As Int32
        Public ReadOnly Property Echeance As Int32
            Get
                Return Me._ECHEAN
            End Get
        End Property

        ''' <summary>
        ''' Date de l’échéance
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _DAECHE As Int32
        Public ReadOnly Property DateEcheance As Date
            Get
                Return Me._DAECHE.ToOracleDate(True)
            End Get
        End Property

        ''' <summary>
        ''' Code TVA
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _CODTVA As String
        Public ReadOnly Property CodeTva As String
            Get
                Return Me._CODTVA
            End Get
        End Property

        ''' <summary>
        ''' Pièce saisie par un interne ou un externe (M plate-forme éditique uniquement ; encore que M)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _INEXT As String
        Public ReadOnly Property InterneExterne As String
            Get
                Return Me._INEXT
            End Get
        End Property

        ''' <summary>
        ''' Nom interlocuteur (M plate-forme éditique uniquement ; encore que M)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NOINTE As String
        Public ReadOnly Property NomInterlocuteur As String
            Get
                Return Me._NOINTE
            End Get
        End Property

        ''' <summary>
        ''' Facturation TTC
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _FACTTC As String
        Public ReadOnly Property FacturationTtc As String
            Get
                Return Me._FACTTC
            End Get
        End Property

        ''' <summary>
        ''' Compte d’imputation de la banque ou du client
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _COIMPU As String
        Public ReadOnly Property CompteImputation As String
            Get
                Return Me._COIMPU
            End Get
        End Property

        ''' <summary>
        ''' Code prestataire
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _COPRES As String
        Public ReadOnly Property CodePrestataire As String
            Get
                Return Me._COPRES
            End Get
        End Property

        ''' <summary>
        ''' Montant HT devise
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _MOHTDE As Decimal
        Public ReadOnly Property MontantHTDevise As Decimal
            Get
                Return Me._MOHTDE
            End Get
        End Property

        ''' <summary>
        ''' Montant TVA devise
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _MOTVDE As Decimal
        Public ReadOnly Property MontantTvaDevise As Decimal
            Get
                Return Me._MOTVDE
            End Get
        End Property

        ''' <summary>
        ''' Montant TTC devise
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _MOTTDE As Decimal
        Public ReadOnly Property MontantTtcDevise As Decimal
            Get
                Return Me._MOTTDE
            End Get
        End Property

        ''' <summary>
        ''' Code devise
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _CODEVI As String
        Public ReadOnly Property CodeDevise As String
            Get
                Return Me._CODEVI
            End Get
        End Property

        ''' <summary>
        ''' Valeur du taux de change
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _TACHAN As Decimal
        Public ReadOnly Property TauxChange As Decimal
            Get
                Return Me._TACHAN
            End Get
        End Property

        ''' <summary>
        ''' Montant en euros du TTC
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _MOTTEU As Decimal
        Public ReadOnly Property MontantTtc As Decimal
            Get
                Return Me._MOTTEU
            End Get
        End Property

        ''' <summary>
        ''' N° de dossier de contentieux relatif à la pièce (ABO partiels)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUDOSS As String
        Public ReadOnly Property NumeroDossier As String
            Get
                Return Me._NUDOSS
            End Get
        End Property

        ''' <summary>
        ''' Dernier N° de ligne
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _DENULI As Int32
        Public ReadOnly Property DernierNumLigne As Int32
            Get
                Return Me._DENULI
            End Get
        End Property

        ''' <summary>
        ''' Nbre de lignes de pièces
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NOLIGN As Int32
        Public ReadOnly Property NombreLignes As Int32
            Get
                Return Me._NOLIGN
            End Get
        End Property

        ''' <summary>
        ''' Fréquence de facturation (ABO)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _FREQUE As String
        Public ReadOnly Property Frequence As String
            Get
                Return Me._FREQUE
            End Get
        End Property

        ''' <summary>
        ''' Date du début de période remontant de la date de la pièce
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _DADEPA As Int32
        Public ReadOnly Property DateDepart As Date
            Get
                Return Me._DADEPA.ToOracleDate(True)
            End Get
        End Property

        ''' <summary>
        ''' Nbre de factures déjà réalisées (ABO)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NOFACT As Int32
        Public ReadOnly Property NombreFactures As Int32
            Get
                Return Me._NOFACT
            End Get
        End Property

        ''' <summary>
        ''' Facture automatique par MUSE (ABO partiels)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _RECOND As String
        Public ReadOnly Property Reconduction As String
            Get
                Return Me._RECOND
            End Get
        End Property

        ''' <summary>
        ''' Avancement facturation
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _AVANCE As String
        Public ReadOnly Property Avancement As String
            Get
                Return Me._AVANCE
            End Get
        End Property

        ''' <summary>
        ''' Libellés de pièces inutiles à conserver
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _INUTIL As String
        Public ReadOnly Property Inutile As String
            Get
                Return Me._INUTIL
            End Get
        End Property

        ''' <summary>
        ''' Réintégration du stock
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _RESTOC As String
        Public ReadOnly Property ReintegrationStock As String
            Get
                Return Me._RESTOC
            End Get
        End Property

        ''' <summary>
        ''' Cumul du montant d’avoir créé à partir de cette facture
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _CUMOAV As Decimal
        Public ReadOnly Property CumulMontantAvoir As Decimal
            Get
                Return Me._CUMOAV
            End Get
        End Property

        ''' <summary>
        ''' Pièce au format 4.5 (imprimé)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _PIEDIT As String
        Public ReadOnly Property PieceEditee As String
            Get
                Return Me._PIEDIT
            End Get
        End Property

        ''' <summary>
        ''' Montant accompte partiel de facturation
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _MOACCO As Decimal
        Public ReadOnly Property MontantAccompte As Decimal
            Get
                Return Me._MOACCO
            End Get
        End Property

        ''' <summary>
        ''' Code retenue de garantie
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _COREAC As String
        Public ReadOnly Property CodeRetenueAccompte As String
            Get
                Return Me._COREAC
            End Get
        End Property

        ''' <summary>
        ''' Code retenue de garantie
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _CORETE As String
        Public ReadOnly Property CodeRetenue As String
            Get
                Return Me._CORETE
            End Get
        End Property

        ''' <summary>
        ''' Code tiers du mandataire (factures OR)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _DESTIN As String
        Public ReadOnly Property Destinataire As String
            Get
                Return Me._DESTIN
            End Get
        End Property

        ''' <summary>
        ''' Lettrage accompte
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _LEACCO As String
        Public ReadOnly Property LettrageAccompte As String
            Get
                Return Me._LEACCO
            End Get
        End Property

        ''' <summary>
        ''' N° Abo origine pour éviter le recours à N°quittance
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUABOR As Int32
        Public ReadOnly Property NumeroAboOrigine As Int32
            Get
                Return Me._NUABOR
            End Get
        End Property

        ''' <summary>
        ''' Objet de la ligne facture 1
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _OBJET1 As String
        Public ReadOnly Property ObjetLigne1 As String
            Get
                Return Me._OBJET1
            End Get
        End Property

        ''' <summary>
        ''' Objet de la ligne facture 2
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _OBJET2 As String
        Public ReadOnly Property ObjetLigne2 As String
            Get
                Return Me._OBJET2
            End Get
        End Property

        ''' <summary>
        ''' Objet de la ligne facture 3
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _OBJET3 As String
        Public ReadOnly Property ObjetLigne3 As String
            Get
                Return Me._OBJET3
            End Get
        End Property

        ''' <summary>
        ''' Objet de la ligne facture 4
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _OBJET4 As String
        Public ReadOnly Property ObjetLigne4 As String
            Get
                Return Me._OBJET4
            End Get
        End Property

        ''' <summary>
        ''' Objet de la ligne facture 5
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _OBJET5 As String
        Public ReadOnly Property ObjetLigne5 As String
            Get
                Return Me._OBJET5
            End Get
        End Property

        ''' <summary>
        ''' Pièce ref. extournée par celle-ci
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _PIREEX As String
        Public ReadOnly Property PieceReferenceExtourne As String
            Get
                Return Me._PIREEX
            End Get
        End Property

        ''' <summary>
        ''' Position du destinataire de la pièce (0 : Client, 1 : Mandataire)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _PODEST As String
        Public ReadOnly Property PositionDestinataire As String
            Get
                Return Me._PODEST
            End Get
        End Property

        ''' <summary>
        ''' Pièce reçue
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _PRAREC As Int32
        Public ReadOnly Property PRAREC As Int32
            Get
                Return Me._PRAREC
            End Get
        End Property

        ''' <summary>
        ''' Compte d’extourne (pour les pièces de régul)
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _COCOEX As String
        Public ReadOnly Property CompteExtourne As String
            Get
                Return Me._COCOEX
            End Get
        End Property

        ''' <summary>
        ''' Permanente ou Stockée
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _PECSTE As Int32
        Public ReadOnly Property PECSTE As Int32
            Get
                Return Me._PECSTE
            End Get
        End Property

        ''' <summary>
        ''' Date de début de PR
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _DADEPR As Int32
        Public ReadOnly Property DateDebutPR As Date
            Get
                Return Me._DADEPR.ToOracleDate(True)
            End Get
        End Property

        ''' <summary>
        ''' Date de fin de PR
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _DAFIPR As Int32
        Public ReadOnly Property DateFinPR As Date
            Get
                Return Me._DAFIPR.ToOracleDate(True)
            End Get
        End Property

        ''' <summary>
        ''' N° de contrat du tarif privilégié
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _ACCONT As String
        Public ReadOnly Property ACCONT As String
            Get
                Return Me._ACCONT
            End Get
        End Property

        ''' <summary>
        ''' N° de pièce du contrat
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _PECDLG As Int32
        Public ReadOnly Property PECDLG As Int32
            Get
                Return Me._PECDLG
            End Get
        End Property

        ''' <summary>
        ''' N° CHEPTEL
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _NUCHEP As String
        Public ReadOnly Property NumCheptel As String
            Get
                Return Me._NUCHEP
            End Get
        End Property

        ''' <summary>
        ''' Raison sociale Tiers
        ''' </summary>
        ''' <remarks>Champ non nullable</remarks>
        Private _RASOTI As String
        Public ReadOnly Property RaisonSociale As String
            Get
                Return Me._RASOTI
            End Get
        End Property

        ''' <summary>
        ''' Adresse Tiers 1
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _ADTIE1 As String
        Public ReadOnly Property Adresse1 As String
            Get
                Return Me._ADTIE1
            End Get
        End Property

        ''' <summary>
        ''' Adresse 2
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _ADTIE2 As String
        Public ReadOnly Property Adresse2 As String
            Get
                Return Me._ADTIE2
            End Get
        End Property

        ''' <summary>
        ''' Adresse 3
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _ADTIE3 As String
        Public ReadOnly Property Adresse3 As String
            Get
                Return Me._ADTIE3
            End Get
        End Property

        ''' <summary>
        ''' Adresse 4
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _ADTIE4 As String
        Public ReadOnly Property Adresse4 As String
            Get
                Return Me._ADTIE4
            End Get
        End Property

        ''' <summary>
        ''' Adresse 5
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _ADTIE5 As String
        Public ReadOnly Property Adresse5 As String
            Get
                Return Me._ADTIE5
            End Get
        End Property

        ''' <summary>
        ''' Code postal
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _COPOTI As String
        Public ReadOnly Property CodePostal As String
            Get
                Return Me._COPOTI
            End Get
        End Property

        ''' <summary>
        ''' Ville
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _VITIER As String
        Public ReadOnly Property Ville As String
            Get
                Return Me._VITIER
            End Get
        End Property

        ''' <summary>
        ''' Pays
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _PATIER As String
        Public ReadOnly Property Pays As String
            Get
                Return Me._PATIER
            End Get
        End Property

        ''' <summary>
        ''' Numéro BAF
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _NUMBAF As String
        Public ReadOnly Property NumeroBaf As String
            Get
                Return Me._NUMBAF
            End Get
        End Property

        ''' <summary>
        ''' Rib de la pièce
        ''' </summary>
        ''' <remarks>Champ nullable</remarks>
        Private _Loaded_Rib As Boolean
        Private _Rib As RibMuse
        ''' <summary>
        ''' Reading this property can run a database query the first time; see LoadRelatedRibMuse.
        ''' </summary>
        Public ReadOnly Property Rib As RibMuse
            Get
                LoadRelatedRibMuse()
                Return Me._Rib
            End Get
        End Property

        ''' <summary>
        ''' The query runs once per loaded state. The flag is set only after RibMuse.Load returns,
        ''' so if Load throws the flag stays False and the next read of Rib tries again. If Load
        ''' returns Nothing the flag is still set, and Nothing is returned from then on without
        ''' another query. The changing and changed notifications bracket the assignment, so
        ''' listeners see the lazy load as a change of Rib.
        ''' </summary>
        Private Sub LoadRelatedRibMuse()
            If Not Me._Loaded_Rib Then
                OnPropertyChanging("Rib")
                Me._Rib = RibMuse.Load(Me)
                Me._Loaded_Rib = True
                OnPropertyChanged("Rib")
            End If
        End Sub

#End Region

    End Class


    ''' <summary>
    ''' Collection of PieceVente. Its constructors are private, so instances come only from the
    ''' NewInstance functions or from deserialization.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class PieceVenteCollection
        Inherits BaseDataEntityCollection(Of PieceVente)

        ''' <summary>
        ''' Private so that NewInstance is the way to create an empty collection.
        ''' </summary>
        Private Sub New()
            ' NOP
        End Sub

#Region "Méthodes de count"

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' Required by the serialization runtime to rebuild the collection.
            MyBase.New(info, context)
        End Sub


        ''' <summary>
        ''' Implémentation de l'interface ISerializable
        ''' </summary>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub


        Public Shared Function NewInstance() As PieceVenteCollection
            Return New PieceVenteCollection()
        End Function


        ''' <summary>
        ''' The query result is passed to InitializeCollection as given, with no null check here.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of PieceVente)) As PieceVenteCollection
            Dim collec As PieceVenteCollection = PieceVenteCollection.NewInstance()
            collec.InitializeCollection(queryResult)
            Return collec
        End Function

#End Region

    End Class

End Namespace
