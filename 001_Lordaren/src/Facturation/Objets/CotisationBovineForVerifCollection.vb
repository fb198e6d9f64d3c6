' Loads the bovine contributions to verify for one TypeCotisation by calling one of two stored
' procedures, chosen by the type's selection mode, and wraps the rows as CotisationBovineForVerif
' entities. Both public Load overloads funnel into LoadTypeCot. It wires the optional progress
' handler to the collection and the data worker around the query and unwires it afterwards. The
' six Boolean filters pass unchanged as procedure parameters, and the date or period argument
' comes from the campaign minus one.
Option Explicit On
Option Strict On

Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports Microsoft.Data.SqlClient

Namespace Facturation.Objets
<Serializable()> _
Public NotInheritable Class CotisationBovineForVerifCollection
    Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of CotisationBovineForVerif)

    ''' <summary>
    ''' Private, so instances come only from NewInstance or the Load methods.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Public Shared Shadows Function NewInstance() As CotisationBovineForVerifCollection
        Return New CotisationBovineForVerifCollection
    End Function
    ''' <summary>
    ''' Builds a collection from an existing sequence of entities, such as a LINQ filter over
    ''' another collection, through InitializeCollection.
    ''' </summary>
    Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of CotisationBovineForVerif)) As CotisationBovineForVerifCollection
        Dim retour As CotisationBovineForVerifCollection = NewInstance()
        retour.InitializeCollection(queryResult)
        Return retour

    End Function

    ''' <summary>
    ''' Overload without progress reporting; it passes Nothing as the handler.
    ''' </summary>
    Public Shared Shadows Function Load(ByVal typCotis As TypeCotisation, _
                                        ByVal bGetNombreOk As Boolean, _
                                        ByVal bGetNombreDifCalc As Boolean, _
                                        ByVal bGetInactifDateJour As Boolean, _
                                        ByVal bGetTauxNotifElecNotEnough As Boolean, _
                                        ByVal bGetAbonneElecSansSaisieElec As Boolean, _
                                        ByVal bShowNonBovin As Boolean) _
                                       As CotisationBovineForVerifCollection
        Return LoadTypeCot(typCotis, bGetNombreOk, bGetNombreDifCalc, bGetInactifDateJour, bGetTauxNotifElecNotEnough, bGetAbonneElecSansSaisieElec, bShowNonBovin, Nothing)
    End Function

    ''' <summary>
    ''' Same as the other overload, with handler receiving the data worker's processing events while
    ''' the query runs.
    ''' </summary>
    Public Shared Shadows Function Load(ByVal typCotis As TypeCotisation, _
                                        ByVal bGetNombreOk As Boolean, _
                                        ByVal bGetNombreDifCalc As Boolean, _
                                        ByVal bGetInactifDateJour As Boolean, _
                                        ByVal bGetTauxNotifElecNotEnough As Boolean, _
                                        ByVal bGetAbonneElecSansSaisieElec As Boolean, _
                                        ByVal bShowNonBovin As Boolean, _
                                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) _
                                       As CotisationBovineForVerifCollection
        Return LoadTypeCot(typCotis, bGetNombreOk, bGetNombreDifCalc, bGetInactifDateJour, bGetTauxNotifElecNotEnough, bGetAbonneElecSansSaisieElec, bShowNonBovin, handler)
    End Function

    Private Shared Function LoadTypeCot(ByVal typCotis As TypeCotisation, _
                                        ByVal bGetNombreOk As Boolean, _
                                        ByVal bGetNombreDifCalc As Boolean, _
                                        ByVal bGetInactifDateJour As Boolean, _
                                        ByVal bGetTauxNotifElecNotEnough As Boolean, _
                                        ByVal bGetAbonneElecSansSaisieElec As Boolean, _
                                        ByVal bShowNonBovin As Boolean, _
                                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) _
                                       As CotisationBovineForVerifCollection

        ' A missing type is rejected before any database work, since its campaign and selection
        ' mode drive everything below.
        If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")

        ' Both derived values use the campaign minus one. annee feeds the end-of-book date for
        ' mode LB. anneeChiffreMillesime is that year's four-digit notation followed by "12", so a
        ' notation "YYYY" gives "YYYY12" for the SQ modes.
        Dim annee As Annee = typCotis.Campagne - 1
        Dim anneeChiffreMillesime As String = "{0}12".ToFormatInvariant((typCotis.Campagne - 1).Notation4Chiffres)

        Dim worker As DBWorker = Interservices.Data.InterServicesDataWorker.NewInstance
        ' Common prefix of the procedure names; the mode adds the suffix LivreBovin or SuiviAPCA.
        Const sStoredProcVerifCotisBovine As String = "dbo.sp_verif_cotisation_bovine_extraite_"

        ' The collection is created before the query so the handler can be wired to it and to the
        ' worker.
        Dim retour As CotisationBovineForVerifCollection = NewInstance()
        ConnectDataProcessingEvents(retour, worker, handler)

        Dim dTable As DataTable
        Select Case typCotis.CodeModeSelection
            ' Mode LB queries the bovine book up to day 31 of month 12 of annee.
            Case "LB"
                dTable = worker.GetDataTable(handler, _
                                             CommandType.StoredProcedure, _
                                             sStoredProcVerifCotisBovine & "LivreBovin", _
                                             New SqlParameter("@CdTypeCotisation", typCotis.IdTypeCotisation), _
                                             New SqlParameter("@DtFinLivre", annee.DonneJour(12, 31)), _
                                             New SqlParameter("@CotisOK", bGetNombreOk), _
                                             New SqlParameter("@CotisCalcDifNb", bGetNombreDifCalc), _
                                             New SqlParameter("@CotisMaisCheptVide", bGetInactifDateJour), _
                                             New SqlParameter("@CotisNoRemiseElec", bGetTauxNotifElecNotEnough), _
                                             New SqlParameter("@CotisNoSaisieElec", bGetAbonneElecSansSaisieElec), _
                                             New SqlParameter("@ShowNonBovin", bShowNonBovin))

            ' Modes SQ and SQOC share the SuiviAPCA procedure and pass the period string instead
            ' of a date.
            Case "SQ", "SQOC"
                dTable = worker.GetDataTable(handler, _
                                             CommandType.StoredProcedure, _
                                             sStoredProcVerifCotisBovine & "SuiviAPCA", _
                                             New SqlParameter("@CdTypeCotisation", typCotis.IdTypeCotisation), _
                                             New SqlParameter("@PeriodeSuivi", anneeChiffreMillesime), _
                                             New SqlParameter("@CotisOK", bGetNombreOk), _
                                             New SqlParameter("@CotisCalcDifNb", bGetNombreDifCalc), _
                                             New SqlParameter("@CotisMaisCheptVide", bGetInactifDateJour), _
                                             New SqlParameter("@CotisNoRemiseElec", bGetTauxNotifElecNotEnough), _
                                             New SqlParameter("@CotisNoSaisieElec", bGetAbonneElecSansSaisieElec), _
                                             New SqlParameter("@ShowNonBovin", bShowNonBovin))

            ' Any other mode has no verification procedure, and the exception message carries the
            ' mode code.
            Case Else
                Throw New InvalidOperationException("Il n'y a pas de procédure de vérification prévue pour le mode <{0}>.".ToFormatInvariant(typCotis.CodeModeSelection))
        End Select

        ' A Nothing table makes the method return Nothing rather than an empty collection, so
        ' callers must test for it.
        If dTable Is Nothing Then
            retour = Nothing
        Else
            retour.Fill(True, dTable)
        End If

        ' Runs after Fill, with retour possibly Nothing when no table came back.
        DisconnectDataProcessingEvents(retour, worker, handler)
        Return retour

    End Function

End Class
End Namespace
