Imports Lordaren.InterServices.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.UI.Core

Namespace Objets

    ''' <summary>
    ''' Movement of circulation documents in the stock. The operation type decides the allowed
    ''' direction and whether a third party is required.
    ''' </summary>
    Public NotInheritable Class MvtDocCirc
        Inherits BaseMvtDocCirc

#Region "Constructeur"

        ''' <summary>
        ''' Creates an empty movement for new entries; rows read from the database go through the
        ''' private constructor instead.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Private, so within this class only Load builds an entity from a row, passing the row
        ''' from ReadData and position 1.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region "Implémentations spécifiques"

        ''' <summary>
        ''' Reads the current row again by UniqueId through ReadData, the same stored procedure call
        ''' that Load uses.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(Me.UniqueId)
            End Get
        End Property

        ''' <summary>
        ''' Each access returns a new worker from InterServicesDataWorker.NewInstance, as ReadData
        ''' does, so no worker is held in a field.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        ''' <summary>
        ''' The primary key is set before the base class fills the remaining fields from the same
        ''' row.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' The row is checked before any column is read, so a null row raises
            ' ArgumentNullException rather than failing on the IdMvtDocCirc lookup below.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' CType throws if the IdMvtDocCirc column holds DBNull, so a row without an identifier
            ' cannot fill an entity.
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow("IdMvtDocCirc"), Integer))
            MyBase.FillEntityFromDataRow(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Procède à la validation de l'état de l'entité
        ''' </summary>
        ''' <param name="e">Arguments de l'événement appelant de validation.</param>
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
            ' The event arguments carry the result, so a null argument is rejected before any rule
            ' runs.
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The checks below run after the base validation whatever it decided, and they only
            ' ever set Validated to False, never back to True.
            MyBase.OnValidating(e)

            ' A deleted entity skips every field check, so a movement can be deleted even when its
            ' stored values would fail them.
            If Not Me.DataState = DataState.DbDeleted Then
                ' Zero and negative counts are both rejected.
                If Me.NombreDocuments <= 0 Then
                    ' Each failed check shows one warning and exits at once, so the user sees only
                    ' the first problem found, and the order of the checks decides which one that
                    ' is.
                    UserMessage.MessageWarning(WarnTitleSaisieIncomplete,
                                               "Le nombre de documents de circulation doit " &
                                               "supérieur à zéro !")
                    e.Validated = False
                    Exit Sub
                End If

                If Me.TypeOperation Is Nothing Then
                    UserMessage.MessageWarning(WarnTitleSaisieIncomplete,
                                               "Le type d'opération doit être défini !")
                    e.Validated = False
                    Exit Sub
                End If

                ' Date.MinValue is treated as "no date entered".
                If Me.DateOperation = Date.MinValue Then
                    UserMessage.MessageWarning(WarnTitleSaisieIncomplete,
                                               "La date de l'opération doit être définie !")
                    e.Validated = False
                    Exit Sub
                End If

                ' The rules by operation type are: A takes no third party and either direction. D
                ' allows no addition and needs a third party. E allows no addition and takes no
                ' third party. L allows no withdrawal and takes no third party. R allows no
                ' withdrawal and needs a third party. Any other code is rejected.
                Select Case Me.TypeOperation.ValRef
                    ' No ModeAjout or ModeRetrait test is made here. For example, type A with a
                    ' NumeroTiers whose IsValid is False passes, and the save then sends DBNull
                    ' for both third-party parameters when NumeroTiersIsValid is False.
                    Case "A"
                        ' A third party counts as given only when NumeroTiers is set and IsValid.
                        ' An invalid number is treated as absent.
                        If Me.NumeroTiers IsNot Nothing AndAlso Me.NumeroTiers.IsValid Then
                            UserMessage.MessageWarning(WarnTitleSaisieNonValide,
                                                       "Aucun tiers ne doit être fourni " &
                                                       "pour le type d'opération 'Ajustement' !")
                            e.Validated = False
                            Exit Sub
                        End If

                    Case "D"
                        ' D and E test only ModeAjout, while L and R test only ModeRetrait, so
                        ' each type blocks just one direction.
                        If Me.ModeAjout Then
                            UserMessage.MessageWarning(WarnTitleSaisieNonValide,
                                                       "Il n'est pas possible d'ajouter des documents " &
                                                       "au stock avec le type d'opération " &
                                                       "'Distribution éleveur' !")
                            e.Validated = False
                            Exit Sub
                        End If

                        ' A missing required third party is reported under the incomplete-input
                        ' title, while a forbidden one is reported under the invalid-input title.
                        If Not (Me.NumeroTiers IsNot Nothing AndAlso Me.NumeroTiers.IsValid) Then
                            UserMessage.MessageWarning(WarnTitleSaisieIncomplete,
                                                       "Un tiers doit être renseigné " &
                                                       "pour le type d'opération " &
                                                       "'Distribution éleveur' !")
                            e.Validated = False
                            Exit Sub
                        End If

                    Case "E"
                        If Me.ModeAjout Then
                            UserMessage.MessageWarning(WarnTitleSaisieNonValide,
                                                       "Il n'est pas possible d'ajouter des documents " &
                                                       "au stock avec le type d'opération " &
                                                       "'Dépannage autre EDE' !")
                            e.Validated = False
                            Exit Sub
                        End If

                        ' The third-party test here has the same form as for A, so an invalid
                        ' NumeroTiers counts as no third party and passes.
                        If Me.NumeroTiers IsNot Nothing AndAlso Me.NumeroTiers.IsValid Then
                            UserMessage.MessageWarning(WarnTitleSaisieNonValide,
                                                       "Aucun tiers ne doit être fourni " &
                                                       "pour le type d'opération " &
                                                       "'Dépannage autre EDE' !")
                            e.Validated = False
                            Exit Sub
                        End If

                    Case "L"
                        If Me.ModeRetrait Then
                            UserMessage.MessageWarning(WarnTitleSaisieNonValide,
                                                       "Il n'est pas possible de retirer des documents " &
                                                       "du stock avec le type d'opération " &
                                                       "'Livraison de l''imprimeur' !")
                            e.Validated = False
                            Exit Sub
                        End If

                        If Me.NumeroTiers IsNot Nothing AndAlso Me.NumeroTiers.IsValid Then
                            UserMessage.MessageWarning(WarnTitleSaisieNonValide,
                                                       "Aucun tiers ne doit être fourni " &
                                                       "pour le type d'opération " &
                                                       "'Livraison de l''imprimeur' !")
                            e.Validated = False
                            Exit Sub
                        End If

                    Case "R"
                        ' R mirrors D in its third-party rule but blocks the opposite direction,
                        ' withdrawals instead of additions.
                        If Me.ModeRetrait Then
                            UserMessage.MessageWarning(WarnTitleSaisieNonValide,
                                                       "Il n'est pas possible de retirer des documents " &
                                                       "du stock avec le type d'opération " &
                                                       "'Reprise éleveur' !")
                            e.Validated = False
                            Exit Sub
                        End If

                        ' The same test as for D: a NumeroTiers that is Nothing or not IsValid
                        ' counts as missing and stops validation.
                        If Not (Me.NumeroTiers IsNot Nothing AndAlso Me.NumeroTiers.IsValid) Then
                            UserMessage.MessageWarning(WarnTitleSaisieIncomplete,
                                                       "Un tiers doit être renseigné " &
                                                       "pour le type d'opération " &
                                                       "'Reprise éleveur' !")
                            e.Validated = False
                            Exit Sub
                        End If

                    ' The TypeOperation Nothing check above guarantees that ValRef can be read
                    ' here.
                    Case Else
                        ' The code read from ValRef is passed as the argument for the {0}
                        ' placeholder, so the warning shows the exact code that was refused.
                        UserMessage.MessageWarning(WarnTitleSaisieNonValide,
                                                   "Le type d'opération '{0}' n'est pas valide !",
                                                   Me.TypeOperation.ValRef)
                        e.Validated = False
                        Exit Sub
                End Select
            End If
        End Sub


        ''' <summary>
        ''' ReloadDataRow reads the movement back by this same UniqueId.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me.UniqueId.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Constant text that does not depend on the instance, unlike IdentiteEntiteMetier.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Mouvement de document de circulation"
            End Get
        End Property

#End Region

#Region "Membres liés à la persistance"

        ''' <summary>
        ''' Sauvegarde par dbo.Action_MVT_DOC_CIRC : le sens du mouvement est porté par le signe du
        ''' nombre de documents, comme FillEntityFromDataRow le relit.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' Both @MODE and @TypeOperation are declared as one-character Char parameters,
            ' matching the single-letter codes tested in OnValidating.
            Dim pMode As New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1)
            ' InputOutput lets the procedure send back the identifier it creates on insert, while
            ' on other modes the same parameter carries the existing UniqueId in.
            Dim pIdMvtDocCirc As New Microsoft.Data.SqlClient.SqlParameter("@IdMvtDocCirc", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput}
            Dim pTypeOperation As New Microsoft.Data.SqlClient.SqlParameter("@TypeOperation", SqlDbType.Char, 1)
            Dim pTypeTiers As New Microsoft.Data.SqlClient.SqlParameter("@TypeTiers", SqlDbType.Int)
            ' The third-party number is limited to 16 characters, and its type travels separately
            ' in @TypeTiers as an integer.
            Dim pNumeroTiers As New Microsoft.Data.SqlClient.SqlParameter("@NumeroTiers", SqlDbType.VarChar, 16)
            Dim pDtOperation As New Microsoft.Data.SqlClient.SqlParameter("@DtOperation", SqlDbType.DateTime)
            ' Precision 9 with scale 3 leaves six digits before the decimal point, so values up to
            ' 999999.999 in absolute value fit, signed as set below.
            Dim pNbDocuments As New Microsoft.Data.SqlClient.SqlParameter("@NbDocuments", SqlDbType.Decimal) With {.Precision = 9, .Scale = 3}
            Dim pCommentaire As New Microsoft.Data.SqlClient.SqlParameter("@Commentaire", SqlDbType.VarChar, 250)

            pMode.Value = FillParameter(mode)
            ' On insert no identifier exists yet, so DBNull is sent; every other mode sends
            ' UniqueId.
            pIdMvtDocCirc.Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(Me.UniqueId))
            pTypeOperation.Value = FillParameter(Me.CodeTypeOperation)
            ' Un numéro de tiers non valide vaut absence de tiers, comme dans OnValidating.
            pTypeTiers.Value = If(Me.NumeroTiersIsValid, CObj(CInt(Me.NumeroTiers.TypeTiers)), DBNull.Value)
            pNumeroTiers.Value = If(Me.NumeroTiersIsValid, CObj(Me.NumeroTiers.Numero), DBNull.Value)
            ' DateOperation has passed the Date.MinValue check in OnValidating when the entity was
            ' validated before saving.
            pDtOperation.Value = FillParameter(Me.DateOperation)
            ' Example: a withdrawal of 5 documents with ModeRetrait set is sent as -5, and an
            ' addition of 5 is sent as 5, while NombreDocuments itself stays positive as
            ' OnValidating requires.
            pNbDocuments.Value = FillParameter(If(Me.ModeRetrait, -Me.NombreDocuments, Me.NombreDocuments))
            ' Both Nothing and an empty string are stored as NULL, so an empty comment cannot be
            ' told apart from no comment after a reload.
            pCommentaire.Value = If(String.IsNullOrEmpty(Me.Commentaire), DBNull.Value, CObj(Me.Commentaire))

            ' All eight parameters go to dbo.Action_MVT_DOC_CIRC in a single call, with @MODE
            ' carrying the requested mode.
            Dim r As QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_MVT_DOC_CIRC",
                                                   pMode, pIdMvtDocCirc, pTypeOperation, pTypeTiers, pNumeroTiers,
                                                   pDtOperation, pNbDocuments, pCommentaire)
            ' ProcessEntityWithUpdateResults turns the query result into the success flag that
            ' this function returns.
            Dim success As Boolean = ProcessEntityWithUpdateResults(r)
            ' The returned key is copied to the entity only after a successful insert that sent
            ' back a non-null value, so a failed insert or an update leaves the key as it was.
            If success AndAlso mode = ModeInsert AndAlso pIdMvtDocCirc.Value IsNot Nothing AndAlso pIdMvtDocCirc.Value IsNot DBNull.Value Then
                SetObjectDatabasePrimaryKeyValue(CInt(pIdMvtDocCirc.Value))
            End If
            Return success
        End Function

        ''' <summary>
        ''' Shared so that Load can read a row before any instance exists; ReloadDataRow calls it
        ''' with UniqueId for an existing entity.
        ''' </summary>
        Private Shared Function ReadData(ByVal idMvtDocCirc As Integer) As DataRow
            Return InterServicesDataWorker.NewInstance() _
                                     .GetDataRow(CommandType.StoredProcedure,
                                                 "dbo.sp_get_MVT_DOC_CIRC",
                                                 New Microsoft.Data.SqlClient.SqlParameter("@IdMvtDocCirc", idMvtDocCirc))
        End Function

        ''' <summary>
        ''' Zero and negative identifiers return Nothing without querying the database. A missing
        ''' row also returns Nothing.
        ''' </summary>
        Public Shared Function Load(ByVal idMvtDocCirc As Integer) As MvtDocCirc
            If idMvtDocCirc <= 0 Then Return Nothing

            Dim dRow As DataRow = ReadData(idMvtDocCirc)
            If dRow Is Nothing Then Return Nothing

            ' Position 1 is passed because a single row is read for one identifier.
            Return New MvtDocCirc(dRow, 1)
        End Function

#End Region

    End Class

End Namespace
