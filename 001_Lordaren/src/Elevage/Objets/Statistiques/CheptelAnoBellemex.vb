' Holds one anomaly found when a holding is checked against its Bellemex enterprise. Each anomaly
' also carries the holding's active species, its category, the breeder name and commune, and a
' one-letter follow-up status. A record is built from a Cheptel and a check result, rebuilt from a
' row returned by a read procedure, or restored by the fast serializer. In every case it is keyed
' by holding number, enterprise code and synchronisation indicator. Saving passes every field,
' with a mode character, to one stored procedure. The status methods change only the status,
' notify listeners of it and its derived label and icon, and can save at once.
Imports System.Data.Common
Imports System.Security
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.DictionarySpecialized
Imports Lordaren.Elevage.Objets.Tiers
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Bellemex.Process
Imports Lordaren.Bellemex.Objets
Imports Lordaren.Bellemex
Imports Lordaren.Core
Imports Lordaren.Core.UI
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.SqlServer

Namespace Elevage.Objets.Statistiques

    '''<summary>
    ''' Anomalies scan cheptels Bellemex
    '''</summary>
    <Serializable()> _
    Public Class CheptelAnoBellemex
        Inherits EdeUpdatableDataEntity

#Region " Champs "

        ''' <summary>
        ''' Code saved when the holding has no Bellemex enterprise. It keeps the key column (Char 10)
        ''' filled, and CodeEntrepriseBellemexFormatted shows it as empty.
        ''' </summary>
        Private Const _NO_CODE_BELLEMEX As String = "Exxxxxxxxx"
        ''' <summary>
        ''' Holding identifier, first part of the row key. When the entity is filled from a database
        ''' row, the country part is set to "FR".
        ''' </summary>
        Private _Cheptel As IdentifiantCheptel
        ''' <summary>
        ''' Enterprise code, sent as Char(10). It holds _NO_CODE_BELLEMEX when the holding had no
        ''' enterprise at construction.
        ''' </summary>
        Private _CodeEntBellemex As String
        ''' <summary>
        ''' External enterprise id. It is an empty string when there is no enterprise or the column
        ''' is NULL. LienHttpBellemex is built from it and it is sent to the save procedure, but
        ''' ReadData does not use it.
        ''' </summary>
        Private _IdEntBellemex As String
        ''' <summary>
        ''' Synchronisation indicator, third part of the key. It is sent as TinyInt and written as
        ''' Int16 in the fast-serializer stream.
        ''' </summary>
        Private _Synchro As Byte
        Private _CodeAnomalie As TiersBellemexCheckResultType
        Private _LibelleAnomalie As String
        Private _DtAnomalie As Date
        ''' <summary>
        ''' One-letter follow-up status. New anomalies start at "-". MajStatut only accepts codes
        ''' that have an entry in StatutAnoCheptelBellemexDictionary.
        ''' </summary>
        Private _Statut As String
        ''' <summary>
        ''' Species flags are set in the constructor from the active production periods and are
        ''' stored as Bit columns.
        ''' </summary>
        Private _EstBovins As Boolean
        Private _EstOvins As Boolean
        Private _EstCaprins As Boolean
        Private _EstPorcins As Boolean
        Private _EstVolailles As Boolean
        Private _Categorie As String
        ''' <summary>
        ''' Breeder name and commune come from the holding at construction, or from the NomEleveur
        ''' and Commune columns. They become an empty string when those columns are NULL.
        ''' </summary>
        Private _NomEleveur As String
        Private _CommuneEleveur As String

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Builds an anomaly from a holding and the result of its Bellemex check. It throws
        ''' ArgumentNullException when either argument is Nothing. The anomaly date is the local
        ''' time at construction.
        ''' </summary>
        Public Sub New(ByVal chept As Cheptel, ByVal ckResult As TiersBellemexCheckResult)
            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If

            If ckResult Is Nothing Then
                Throw New ArgumentNullException("ckResult")
            End If

            _Cheptel = chept.NumeroCheptel
            ' A holding without an enterprise gets the placeholder code, so the key column is not
            ' left empty, and an empty external id.
            If chept.EntrepriseBellemex Is Nothing Then
                _CodeEntBellemex = _NO_CODE_BELLEMEX
                _IdEntBellemex = String.Empty
            Else
                _CodeEntBellemex = chept.EntrepriseBellemex.CodeBellemex
                _IdEntBellemex = chept.EntrepriseBellemex.ExternalTableId
            End If
            ' Cheptel, CodeEntBellemex and Synchro form the key that ReloadDataRow and Load use to
            ' find this row again.
            _Synchro = 2
            _CodeAnomalie = ckResult.Result
            _LibelleAnomalie = ckResult.UserMessage
            _DtAnomalie = DateTime.Now
            ' "-" is the status that IconeStatut shows without an icon and that OterStatut
            ' restores.
            _Statut = "-"

            ' Only active periods count, and a flag once set stays True. For example, a holding
            ' with an active "B" period and an active "O" period gets both EstBovins and EstOvins.
            ' Espece codes other than B, O, C, P and V set no flag.
            For Each periode As Belterex.PeriodeProduction In chept.PeriodesProduction
                If periode.EstActif Then
                    Select Case periode.Espece
                        Case "B"
                            _EstBovins = True
                        Case "O"
                            _EstOvins = True
                        Case "C"
                            _EstCaprins = True
                        Case "P"
                            _EstPorcins = True
                        Case "V"
                            _EstVolailles = True
                    End Select
                End If
                ' These values do not depend on the period, so every pass writes the same values.
                ' They are assigned only inside the loop, so they stay unset when
                ' PeriodesProduction is empty.
                _Categorie = chept.CategorieCheptelBovin
                _NomEleveur = chept.Denomination
                _CommuneEleveur = chept.CommuneTiers

            Next

        End Sub

        ''' <summary>
        ''' Used by Load to wrap a row returned by the read procedure. rowPosition is passed
        ''' unchanged to the base entity.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Deserialization constructor; its body only forwards to the base class.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Méthodes "

        '''<summary>
        ''' Obtenir les données pour la sérialisation
        '''</summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Nothing of this class is added here. Its own fields are written and read by the
            ' InternalSerializeOwnedData and InternalDeserializeOwnedData overrides.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data first, then the class fields in a fixed order.
        ''' InternalDeserializeOwnedData reads them back in exactly this order with matching types.
        ''' Any field added, removed or moved must change in both methods together, or every later
        ''' value is read from the wrong position.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            'Base
            MyBase.InternalSerializeOwnedData(writer, context)

            'Champs propres
            writer.WriteObject(_Cheptel)
            writer.WriteOptimized(_CodeEntBellemex)
            writer.WriteOptimized(_IdEntBellemex)
            ' The byte is widened to Int16 and narrowed back with CByte on read. The enum is
            ' stored as its Int32 value, so renumbering TiersBellemexCheckResultType changes what
            ' existing streams decode to.
            writer.WriteOptimized(CShort(_Synchro))
            writer.WriteOptimized(CInt(_CodeAnomalie))
            writer.WriteOptimized(_LibelleAnomalie)
            writer.WriteOptimized(_DtAnomalie)
            writer.WriteOptimized(_Statut)
            ' Booleans use plain Write, matched by ReadBoolean on read, not the optimized methods
            ' used for the other fields.
            writer.Write(_EstBovins)
            writer.Write(_EstOvins)
            writer.Write(_EstCaprins)
            writer.Write(_EstPorcins)
            writer.Write(_EstVolailles)
            writer.WriteOptimized(_Categorie)

        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: base data first, then each field with the reader
        ''' call that matches its writer call.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            'Base
            MyBase.InternalDeserializeOwnedData(reader, context)

            'Champs propres
            With reader
                _Cheptel = CType(.ReadObject(), IdentifiantCheptel)
                _CodeEntBellemex = .ReadOptimizedString()
                _IdEntBellemex = .ReadOptimizedString()
                ' Matches the CShort write. CByte throws OverflowException for a value outside 0
                ' to 255.
                _Synchro = CByte(.ReadOptimizedInt16())
                _CodeAnomalie = CType(.ReadOptimizedInt32(), TiersBellemexCheckResultType)
                _LibelleAnomalie = .ReadOptimizedString()
                _DtAnomalie = .ReadOptimizedDateTime()
                _Statut = .ReadOptimizedString()
                _EstBovins = .ReadBoolean()
                _EstOvins = .ReadBoolean()
                _EstCaprins = .ReadBoolean()
                _EstPorcins = .ReadBoolean()
                _EstVolailles = .ReadBoolean()
                _Categorie = .ReadOptimizedString()
            End With

        End Sub

        ''' <summary>
        ''' IdEntBellemex is not part of the lookup. A row is found by holding, enterprise code and
        ''' synchronisation indicator only.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' _Cheptel may be Nothing here, in which case ReadData returns Nothing without
                ' querying.
                Return ReadData(Me.Cheptel, Me.CodeEntrepriseBellemex, Me.IndicateurSynchronisation)
            End Get
        End Property

        ''' <summary>
        ''' Sends every field to one stored procedure: the key parameters first, then the values to
        ''' write. mode is the one-character action code supplied by the caller. The Boolean result
        ''' is whatever ProcessEntityWithUpdateResults derives from the QueryResult.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean

            'Déclarer les paramètres en lecture seule
            Dim pkMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
            ' The holding number goes into Char(8) and the enterprise code into Char(10), which is
            ' the length of _NO_CODE_BELLEMEX.
            Dim pkCheptel As New SqlParameter("@Cheptel", SqlDbType.Char, 8)
            Dim pkCodeEntBellemex As New SqlParameter("@CodeEntBellemex", SqlDbType.Char, 10)
            Dim pkIdEntBellemex As New SqlParameter("@IdEntBellemex", SqlDbType.Char, 16)
            Dim pkSynchro As New SqlParameter("@Synchro", SqlDbType.TinyInt)

            'Déclarer les paramètres d'écriture
            Dim pCodeAnomalie As New SqlParameter("@CodeAnomalie", SqlDbType.Int)
            Dim pLibAnomalie As New SqlParameter("@LibelleAnomalie", SqlDbType.VarChar, 250)
            Dim pDtAnomalie As New SqlParameter("@DtAnomalie", SqlDbType.DateTime)
            Dim pStatut As New SqlParameter("@Statut", SqlDbType.Char, 1)
            Dim pEstBovins As New SqlParameter("@EstBovins", SqlDbType.Bit)
            Dim pEstOvins As New SqlParameter("@EstOvins", SqlDbType.Bit)
            Dim pEstCaprins As New SqlParameter("@EstCaprins", SqlDbType.Bit)
            Dim pEstPorcins As New SqlParameter("@EstPorcins", SqlDbType.Bit)
            Dim pEstVolailles As New SqlParameter("@EstVolailles", SqlDbType.Bit)
            Dim pCategorie As New SqlParameter("@Categorie", SqlDbType.VarChar, 4)

            'Valeurs des paramètres en lecture seule
            pkMode.Value = FillParameter(mode)
            ' Only the number part of the holding identifier is sent. The country part is not
            ' stored and comes back as "FR" in FillEntityFromDataRow.
            pkCheptel.Value = FillParameter(Me.Cheptel.Numero)
            pkCodeEntBellemex.Value = FillParameter(Me.CodeEntrepriseBellemex)
            pkIdEntBellemex.Value = FillParameter(Me.IdEntrepriseBellemex)
            ' The byte fits the TinyInt parameter over its whole 0 to 255 range.
            pkSynchro.Value = FillParameter(Me.IndicateurSynchronisation)

            'Valeurs des paramètres d'écriture
            pCodeAnomalie.Value = FillParameter(CInt(Me.CodeAnomalie))
            pLibAnomalie.Value = FillParameter(Me.LibelleAnomalie)
            pDtAnomalie.Value = FillParameter(Me.DateAnomalie)
            pStatut.Value = FillParameter(Me.Statut)
            pEstBovins.Value = FillParameter(Me.EstBovins)
            pEstOvins.Value = FillParameter(Me.EstOvins)
            pEstCaprins.Value = FillParameter(Me.EstCaprins)
            pEstPorcins.Value = FillParameter(Me.EstPorcins)
            pEstVolailles.Value = FillParameter(Me.EstVolailles)
            pCategorie.Value = FillParameter(Me.Categorie)

            ' With CommandType.StoredProcedure, SqlClient binds these parameters by name, so their
            ' order in this call does not decide which column they fill.
            Dim qr As QueryResult = MyBase.ExecuteNonQuery(CommandType.StoredProcedure, _
                                                           "stats.Action_ANO_CHEP_BELLEMEX", _
                                                           pkMode, pkCheptel, pkCodeEntBellemex, pkIdEntBellemex, pkSynchro, _
                                                           pCodeAnomalie, pLibAnomalie, pDtAnomalie, pStatut, _
                                                           pEstBovins, pEstOvins, pEstCaprins, pEstPorcins, pEstVolailles, pCategorie)

            Return MyBase.ProcessEntityWithUpdateResults(qr)

        End Function


        ''' <summary>
        ''' Rebuilds every field from a row of the read procedure. Some column names differ from the
        ''' property names, such as Synchro, DtAnomalie and Commune.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If
            ' The row holds only the holding number, so the country is fixed to "FR".
            _Cheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString())
            _CodeEntBellemex = dRow("CodeEntBellemex").ToString()
            ' Only IdEntBellemex, Categorie, NomEleveur and Commune may be NULL. A NULL in the
            ' other columns makes the CByte, CInt, CDate or CBool casts throw.
            _IdEntBellemex = If(dRow.IsNull("IdEntBellemex"), String.Empty, dRow("IdEntBellemex").ToString())
            _Synchro = CByte(dRow("Synchro"))
            ' Any integer in the column is cast to the enum; the value is not checked against the
            ' defined members.
            _CodeAnomalie = CType(CInt(dRow("CodeAnomalie")), TiersBellemexCheckResultType)
            _LibelleAnomalie = dRow("LibelleAnomalie").ToString()
            _DtAnomalie = CDate(dRow("DtAnomalie"))
            _Statut = dRow("Statut").ToString()
            _EstBovins = CBool(dRow("EstBovins"))
            _EstOvins = CBool(dRow("EstOvins"))
            _EstCaprins = CBool(dRow("EstCaprins"))
            _EstPorcins = CBool(dRow("EstPorcins"))
            _EstVolailles = CBool(dRow("EstVolailles"))
            _Categorie = If(dRow.IsNull("Categorie"), String.Empty, dRow("Categorie").ToString())
            _NomEleveur = If(dRow.IsNull("NomEleveur"), String.Empty, dRow("NomEleveur").ToString())
            _CommuneEleveur = If(dRow.IsNull("Commune"), String.Empty, dRow("Commune").ToString())
        End Sub

#End Region

#Region " Propriétés " 'Entity

        ''' <summary>
        ''' Key shown for this entity. For example, holding "1234567" with no enterprise and
        ''' indicator 2 gives "01 234 567-Exxxxxxxxx [2]". It uses the raw code, not
        ''' CodeEntrepriseBellemexFormatted, so the placeholder appears.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return "{0}-{1} [{2}]".ToFormatInvariant(Me.CheptelFormatted, Me.CodeEntrepriseBellemex, Me.IndicateurSynchronisation)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "CheptelAnoBellemex"
            End Get
        End Property

        Public ReadOnly Property Cheptel() As IdentifiantCheptel
            Get
                Return _Cheptel
            End Get
        End Property

        Public ReadOnly Property CheptelFormatted As String
            Get
                If _Cheptel Is Nothing Then
                    Return String.Empty
                End If
                ' Long.Parse throws when the number is not numeric. The custom format pads to
                ' eight digits in groups of 2, 3 and 3, so "1234567" becomes "01 234 567". A
                ' longer number keeps its extra digits in front.
                Return Long.Parse(_Cheptel.Numero).ToString("00 000 000")
            End Get
        End Property

        Public ReadOnly Property CodeEntrepriseBellemex() As String
            Get
                Return _CodeEntBellemex
            End Get
        End Property

        ''' <summary>
        ''' Display form of the code: the placeholder gives an empty string, and any other code is
        ''' returned as it is.
        ''' </summary>
        Public ReadOnly Property CodeEntrepriseBellemexFormatted() As String
            Get
                If _CodeEntBellemex = _NO_CODE_BELLEMEX Then
                    Return String.Empty
                End If
                Return _CodeEntBellemex
            End Get
        End Property

        Public ReadOnly Property IdEntrepriseBellemex() As String
            Get
                Return _IdEntBellemex
            End Get
        End Property

        Public ReadOnly Property LienHttpBellemex As Uri
            Get
                ' Built from the external id as it is, including when that id is an empty string.
                Return BellemexUriBuilder.BuildEnterpriseUri(_IdEntBellemex)
            End Get
        End Property

        Public ReadOnly Property IndicateurSynchronisation As Byte
            Get
                Return _Synchro
            End Get
        End Property

        Public ReadOnly Property CodeAnomalie As TiersBellemexCheckResultType
            Get
                Return _CodeAnomalie
            End Get
        End Property

        ''' <summary>
        ''' Gives the numeric value of the enum as text, not the member name; a member with value 3
        ''' gives "3".
        ''' </summary>
        Public ReadOnly Property CodeAnomalieString As String
            Get
                Return CInt(_CodeAnomalie).ToString()
            End Get
        End Property

        Public ReadOnly Property LibelleAnomalie() As String
            Get
                Return _LibelleAnomalie
            End Get
        End Property

        Public ReadOnly Property Statut() As String
            Get
                Return _Statut
            End Get
        End Property

        Public ReadOnly Property LibelleStatut() As String
            Get
                ' A dictionary instance is obtained on every read. A status with no entry gives an
                ' empty label instead of throwing.
                Dim dict As StatutAnoCheptelBellemexDictionary = StatutAnoCheptelBellemexDictionary.NewInstance()
                If Not dict.ContainsKey(_Statut) Then
                    Return String.Empty
                End If
                Return dict(_Statut).LibRef
            End Get
        End Property

        ''' <summary>
        ''' The SortType attribute ties this icon column to the Statut string as its sort key.
        ''' </summary>
        <SortType(SortType.String, "Statut")> _
        Public ReadOnly Property IconeStatut() As Integer
            Get
                ' Each code set by OterStatut and the Mark methods has a case here. Any other
                ' value, including Nothing, falls to Case Else and gives -1.
                Select Case _Statut
                    Case "-"
                        Return BasicIcons.NoIcon
                    Case "T"
                        Return BasicIcons.Ok
                    Case "D"
                        Return LordarenIcons.Enveloppe
                    Case "E"
                        Return LordarenIcons.Etoile
                    Case "C"
                        Return LordarenIcons.Telephone
                    Case "I"
                        Return LordarenIcons.LogoCA
                    Case "X"
                        Return LordarenIcons.Ignorer
                    Case Else
                        Return -1
                End Select
            End Get
        End Property

        Public ReadOnly Property DateAnomalie() As Date
            Get
                Return _DtAnomalie
            End Get
        End Property

        Public ReadOnly Property EstBovins() As Boolean
            Get
                Return _EstBovins
            End Get
        End Property

        ''' <summary>
        ''' Same pattern for each species: the species icon when the flag is set, NoIcon otherwise,
        ''' with the Boolean flag as sort key.
        ''' </summary>
        <SortType(SortType.Boolean, "EstBovins")> _
        Public ReadOnly Property IconeEstBovins() As Integer
            Get
                If Not Me.EstBovins Then
                    Return BasicIcons.NoIcon
                End If
                Return LordarenIcons.Bovins
            End Get
        End Property

        Public ReadOnly Property EstOvins() As Boolean
            Get
                Return _EstOvins
            End Get
        End Property

        <SortType(SortType.Boolean, "EstOvins")> _
        Public ReadOnly Property IconeEstOvins() As Integer
            Get
                If Not Me.EstOvins Then
                    Return BasicIcons.NoIcon
                End If
                Return LordarenIcons.Ovins
            End Get
        End Property

        Public ReadOnly Property EstCaprins() As Boolean
            Get
                Return _EstCaprins
            End Get
        End Property

        <SortType(SortType.Boolean, "EstCaprins")> _
        Public ReadOnly Property IconeEstCaprins() As Integer
            Get
                If Not Me.EstCaprins Then
                    Return BasicIcons.NoIcon
                End If
                Return LordarenIcons.Caprins
            End Get
        End Property

        Public ReadOnly Property EstPorcins() As Boolean
            Get
                Return _EstPorcins
            End Get
        End Property

        <SortType(SortType.Boolean, "EstPorcins")> _
        Public ReadOnly Property IconeEstPorcins() As Integer
            Get
                If Not Me.EstPorcins Then
                    Return BasicIcons.NoIcon
                End If
                Return LordarenIcons.Porcins
            End Get
        End Property

        Public ReadOnly Property EstVolailles() As Boolean
            Get
                Return _EstVolailles
            End Get
        End Property

        <SortType(SortType.Boolean, "EstVolailles")> _
        Public ReadOnly Property IconeEstVolailles() As Integer
            Get
                If Not Me.EstVolailles Then
                    Return BasicIcons.NoIcon
                End If
                Return LordarenIcons.Volailles
            End Get
        End Property

        Public ReadOnly Property Categorie() As String
            Get
                Return _Categorie
            End Get
        End Property

        Public ReadOnly Property NomEleveur() As String
            Get
                Return _NomEleveur
            End Get
        End Property

        Public ReadOnly Property CommuneEleveur() As String
            Get
                Return _CommuneEleveur
            End Get
        End Property

        ''' <summary>
        ''' Each status method passes one fixed code to MajStatut and returns its result. The code
        ''' must also exist in StatutAnoCheptelBellemexDictionary, or the call returns False and
        ''' nothing changes.
        ''' </summary>
        Public Function OterStatut(ByVal autoSave As Boolean) As Boolean
            Return MajStatut("-", autoSave)
        End Function

        Public Function MarkStatutTraite(ByVal autoSave As Boolean) As Boolean
            Return MajStatut("T", autoSave)
        End Function

        Public Function MarkStatutContacter(ByVal autoSave As Boolean) As Boolean
            Return MajStatut("C", autoSave)
        End Function

        Public Function MarkStatutDossierEnvoye(ByVal autoSave As Boolean) As Boolean
            Return MajStatut("D", autoSave)
        End Function

        Public Function MarkStatutExpertiser(ByVal autoSave As Boolean) As Boolean
            Return MajStatut("E", autoSave)
        End Function

        Public Function MarkStatutVoirInterne(ByVal autoSave As Boolean) As Boolean
            Return MajStatut("I", autoSave)
        End Function

        Public Function MarkStatutIgnorer(ByVal autoSave As Boolean) As Boolean
            Return MajStatut("X", autoSave)
        End Function

        ''' <summary>
        ''' Returns False, leaving the entity untouched, for an empty code or one missing from
        ''' StatutAnoCheptelBellemexDictionary. Returns True with no notification and no save when
        ''' the status is already st, even if autoSave is True. Otherwise it changes the status with
        ''' notifications and returns True, or the result of SaveToDatabase when autoSave is set.
        ''' </summary>
        Private Function MajStatut(ByVal st As String, ByVal autoSave As Boolean) As Boolean
            If String.IsNullOrEmpty(st) Then
                Return False
            End If

            If Not StatutAnoCheptelBellemexDictionary.NewInstance().ContainsKey(st) Then
                Return False
            End If

            If _Statut = st Then
                Return True
            End If

            ' LibelleStatut and IconeStatut are computed from _Statut, so bound views are told
            ' that all three change together, before and after the assignment.
            MyBase.OnPropertyChanging("Statut", "LibelleStatut", "IconeStatut")
            _Statut = st
            MyBase.OnPropertyChanged("Statut", "LibelleStatut", "IconeStatut")

            If Not autoSave Then
                Return True
            End If
            Return MyBase.SaveToDatabase()

        End Function

        ''' <summary>
        ''' Returns Nothing for a missing holding instead of throwing. Otherwise it asks the read
        ''' procedure for the row keyed by holding number, enterprise code and synchronisation
        ''' indicator.
        ''' </summary>
        Private Shared Function ReadData(ByVal chept As IdentifiantCheptel, ByVal codeEntBellemex As String, ByVal indSynchro As Byte) As DataRow
            If chept Is Nothing Then
                Return Nothing
            End If
            Return EdeDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                                                          "stats.sp_get_V_ANO_CHEP_BELLEMEX", _
                                                          New SqlParameter("@Cheptel", chept.Numero), _
                                                          New SqlParameter("@CodeEntBellemex", codeEntBellemex), _
                                                          New SqlParameter("@Synchro", indSynchro))
        End Function

        ''' <summary>
        ''' Looks the anomaly up by the enterprise's own code. A holding saved without an
        ''' enterprise, under the placeholder code, cannot be found through this overload because it
        ''' requires an enterprise.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal chept As Cheptel, ByVal ent As EntrepriseBellemex, ByVal indSynchro As Byte) As CheptelAnoBellemex
            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If

            If ent Is Nothing Then
                Throw New ArgumentNullException("ent")
            End If

            ' IdEntBellemex of the enterprise is not used in the lookup.
            Return Load(chept.NumeroCheptel, ent.CodeBellemex, indSynchro)
        End Function

        ''' <summary>
        ''' Returns Nothing rather than throwing when ReadData gives no row. A found row is wrapped
        ''' at position 1.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal codeEntBellemex As String, ByVal indSynchro As Byte) As CheptelAnoBellemex
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Dim dRow As DataRow = ReadData(numeroCheptel, codeEntBellemex, indSynchro)
            If Not dRow Is Nothing Then
                Return New CheptelAnoBellemex(dRow, 1)
            Else
                Return Nothing
            End If
        End Function

#End Region

    End Class

End Namespace
