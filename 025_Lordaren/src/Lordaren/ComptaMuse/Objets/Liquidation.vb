Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data

Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Extensions

Namespace Lordaren.ComptaMuse.Objets

#Region " Liquidation "

    ''' <summary>Liquidation MUSE</summary>
    <Serializable()> _
    Public NotInheritable Class Liquidation : Inherits BaseLiquidationMuse : Implements ICopyable(Of Liquidation)

#Region " Constructeurs privés "

        ''' <summary>
        ''' The concrete type is passed to the base along with the row. The constructor is private,
        ''' so the two Load overloads are the only way in this class to build one.
        ''' </summary>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(GetType(Liquidation), dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' The serialization data is handed straight to BaseLiquidationMuse. This class has no
        ''' fields of its own to restore.
        ''' </summary>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' This adds nothing to the base, because the class holds no state of its own.
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Shadows means this Copy is used only through a Liquidation reference. DirectCast throws
        ''' InvalidCastException if CopyCore returns another type.
        ''' </summary>
        Public Shadows Function Copy() As Liquidation Implements ICopyable(Of Liquidation).Copy
            Return DirectCast(MyBase.CopyCore(), Liquidation)
        End Function

#End Region

#Region " Abstraction "

        ''' <summary>
        ''' The accounting code is read here before the base fill.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            ' The null guard comes before the column read, because the code must be read before
            ' the base fill.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            Dim codeCompta As String = dRow("CdComptabilite").ToString()
            ' A code that Comptabilite does not know is kept as an empty string, not as read.
            Me.InternalCodeComptabilite = If(Comptabilite.ComptabiliteExists(codeCompta), codeCompta, String.Empty)
            ' The base fill runs after InternalCodeComptabilite is set, so it already sees the
            ' filtered value.
            MyBase.FillEntityFromDataRow(dRow, rowPosition)
        End Sub

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' For example, establishment "E", code "BU", type "OR", exercise 2010, journal "J"
                ' and number 42 give "E-BU-OR-2010-J-0000042". D4 and D7 pad with leading zeros,
                ' and invariant culture keeps the text the same on every machine.
                Return "{0}-{1}-{2}-{3:D4}-{4}-{5:D7}".ToFormatInvariant(Me.CodeEtablissement, Me.CodeComptabiliteMuse, Me.TypeLiquidation, Me.ExerciceMuse, Me.JournalLiquidation, Me.NumeroLiquidation)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                ' A fixed label that is the same for every instance.
                Return "Liquidation Muse"
            End Get
        End Property

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Reloads by the same seven-part key that ReadData takes.
                Return ReadData(Me.InternalCodeComptabilite, Me.CodeEtablissement, Me.CodeComptabiliteMuse, _
                                Me.TypeLiquidation, Me.ExerciceMuse, Me.JournalLiquidation, Me.NumeroLiquidation)
            End Get
        End Property

        ''' <summary>
        ''' Through a Liquidation reference this always routes to
        ''' ThrowNoSaveToDatabaseSupportException. Because of Shadows, a call through a base-typed
        ''' reference runs the base method instead. Return False is reached only if that base call
        ''' returns.
        ''' </summary>
        Public Shadows Function SaveToDatabase() As Boolean
            MyBase.ThrowNoSaveToDatabaseSupportException()
            Return False
        End Function

#End Region

#Region " Accèseurs "

        ''' <summary>
        ''' This returns an empty string when the stored code was unknown to Comptabilite at fill
        ''' time.
        ''' </summary>
        Public ReadOnly Property CodeComptabilite() As String
            Get
                Return Me.InternalCodeComptabilite
            End Get
        End Property

        Public ReadOnly Property Comptabilite() As Comptabilite
            Get
                Return Me.InternalComptabilite
            End Get
        End Property

#End Region

#Region " Accès aux données "

        ''' <summary>
        ''' Looks up one liquidation by its full key. Returns Nothing when no row matches.
        ''' </summary>
        Private Shared Function ReadData(codeCompta As String, _
                                          codeEtablissement As String, _
                                          codecomptabilite As String, _
                                          typLiquidation As String, _
                                          exercice As Integer, _
                                          jourLiquidation As String, _
                                          numLiquidation As Integer) As DataRow
            ' A new worker is obtained for each lookup. Both ReloadDataRow and the first Load
            ' overload come through here.
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Return worker.GetDataRow(CommandType.StoredProcedure, "muse.sp_get_MS_ENL_Pk", _
                                     New SqlParameter("@CdComptabilite", codeCompta), _
                                     New SqlParameter("@COETAB", codeEtablissement), _
                                     New SqlParameter("@COCOMP", codecomptabilite), _
                                     New SqlParameter("@TYLIQU", typLiquidation), _
                                     New SqlParameter("@EXERCI", exercice), _
                                     New SqlParameter("@JOLIQU", jourLiquidation), _
                                     New SqlParameter("@NULIQU", numLiquidation))
        End Function

        Public Overloads Shared Function Load(compta As Comptabilite, _
                                              codecomptabilite As String, _
                                              typLiquidation As String, _
                                              exercice As Integer, _
                                              jourLiquidation As String, _
                                              numLiquidation As Integer) As Liquidation
            ' There is no check on the other arguments. They go to the procedure as given.
            If compta Is Nothing Then Throw New ArgumentNullException("compta")
            ' DT_MUSE_ARRET must be set, or .Value throws InvalidOperationException. The
            ' establishment is the one configured for compta at that date.
            Dim dateArret As Date? = RefParamDivers.GetDateParam("DT_MUSE_ARRET")
            Dim options As OptionsComptabilite = compta.GetOptions(dateArret.Value)
            ' The caller chooses the Muse accounting code here, unlike the title overload, which
            ' derives it.
            Dim dRow As DataRow = ReadData(compta.IdComptabilite, options.MuseCodeEtablissement, codecomptabilite, typLiquidation, exercice, jourLiquidation, numLiquidation)
            If dRow Is Nothing Then
                Return Nothing
            Else
                ' rowPosition is 1 because the key selects a single row.
                Return New Liquidation(dRow, 1)
            End If
        End Function

        ''' <summary>
        ''' Finds a title by its mandate number, not its liquidation number. The liquidation type is
        ''' always "OR".
        ''' </summary>
        Public Overloads Shared Function Load(compta As Comptabilite, exercice As Annee, numTitre As Integer) As Liquidation
            ' Both guards run before any parameter read or database call.
            If compta Is Nothing Then Throw New ArgumentNullException("compta")
            If exercice Is Nothing Then Throw New ArgumentNullException("exercice")
            Dim dateArret As Date? = RefParamDivers.GetDateParam("DT_MUSE_ARRET")
            Dim options As OptionsComptabilite = compta.GetOptions(dateArret.Value)
            ' "BU" is the default Muse accounting code. CAB exercises before 2008 use "03"
            ' instead.
            Dim codeComptabilite As String = "BU"
            ' For example, CAB with exercise 2007 gives "03", CAB with 2008 gives "BU", and any
            ' other compta with 2005 gives "BU". VB's And evaluates both comparisons every time.
            If compta.IdComptabilite = "CAB" And exercice < 2008 Then codeComptabilite = "03"
            ' This query does not go through ReadData, because it uses a different procedure and
            ' the mandate number as the key.
            Dim dataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim dRow As DataRow = dataWorker.GetDataRow(CommandType.StoredProcedure, "muse.sp_get_MS_ENL_Titre", _
                                     New SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                                     New SqlParameter("@COETAB", options.MuseCodeEtablissement), _
                                     New SqlParameter("@COCOMP", codeComptabilite), _
                                     New SqlParameter("@TYLIQU", "OR"), _
                                     New SqlParameter("@EXERCI", exercice.AnneeNumber), _
                                     New SqlParameter("@NUMAND", numTitre))
            ' Nothing means no title matched under type "OR" for this exercise and mandate number.
            If dRow Is Nothing Then
                Return Nothing
            Else
                ' A later reload uses the seven-part key through ReloadDataRow, not this title
                ' query.
                Return New Liquidation(dRow, 1)
            End If
        End Function

#End Region

    End Class

#End Region

End Namespace
