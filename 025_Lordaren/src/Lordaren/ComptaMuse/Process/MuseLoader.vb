Imports System.Text
Imports System.Globalization
Imports Lordaren.ComptaMuse.Objets
Imports GallaTor.Data
Imports Lordaren.ComptaMuse.Data
Imports System.Collections.Specialized
Imports Oracle.ManagedDataAccess.Client
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Lordaren.ComptaMuse.Process

    ''' <summary>
    ''' Copies the Muse tables of one accounting into the central database. It builds a list of SQL
    ''' text commands, then runs them all in a single transaction.
    ''' </summary>
    Public NotInheritable Class MuseLoader

        ''' <summary>
        ''' Nothing until BuildCommands runs. ReloadFromMuse resets it to Nothing whether it
        ''' succeeds or fails.
        ''' </summary>
        Private _Commands As StringCollection

#Region "Properties"

        ''' <summary>
        ''' Lets a caller inspect what BuildCommands produced without running it.
        ''' </summary>
        Public ReadOnly Property Commands As StringCollection
            Get
                Return _Commands
            End Get
        End Property

#End Region

#Region "Methods"

        Public Sub ClearCommands()
            _Commands = Nothing
        End Sub

        ''' <summary>
        ''' Returns True only when every command ran and the transaction was committed. Mode None
        ''' returns False before either database is touched.
        ''' </summary>
        Public Function ReloadFromMuse(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean

            'Effectue tout le rechargement des données dans la base de données depuis la base de données de l'application Muse
            Select Case modeRechargement

                Case ModeRechargementMuse.None
                    Return False

            End Select

            ' All source data is read and turned into commands before the first write. A failure
            ' while building leaves the central database unchanged.
            If BuildCommands(modeRechargement, typeCompta) = True AndAlso _Commands IsNot Nothing Then
                Using worker As InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance

                    If worker Is Nothing Then Return False

                    Dim transactionId As Guid = worker.BeginTransaction()

                    ' Commands run in build order, so each table's DELETE precedes its inserts and
                    ' its tracking command. The first failure rolls back every table, and the old
                    ' rows stay in place.
                    For Each vSql As String In _Commands
                        If worker.ExecuteNonQuery(CommandType.Text, vSql).Success = False Then
                            GoTo Rollback
                        End If
                    Next

                    worker.CommitTransaction(transactionId)

                    ' Cleared after the commit, so the next call rebuilds from fresh source data.
                    ClearCommands()

                    Return True

' Reached only from the loop on the first failed command. The remaining commands are not run.
Rollback:
                    worker.RollbackTransaction(transactionId)

                End Using
            End If

            ' Reached after a build failure or a rollback. Any partial command list is dropped.
            ClearCommands()

            Return False

        End Function

        ''' <summary>
        ''' Starts a new command list and replaces any earlier one. Tables are added in a fixed
        ''' order, MS_PRD through MS_PVE. The first table that fails stops the build with False, and
        ''' Commands keeps the partial list until ClearCommands.
        ''' </summary>
        Public Function BuildCommands(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean

            'Effectue la construction des commandes de rechargement des données dans le DBWorker
            Select Case modeRechargement
                Case ModeRechargementMuse.None
                    Return False
            End Select

            _Commands = New StringCollection()

            'à chaque table, il faut :
            '   1. Vider les données de cette comptabilité
            '   la liste des tables :
            '       MS_PRD,MS_PRI,MS_VAP,MS_RIB,MS_TIE,MS_TRG,MS_ENL,MS_PVE

            If Me.Reload_Produits(modeRechargement, typeCompta) = False Then
                Return False
            End If

            If Me.Reload_ImputationsProduits(modeRechargement, typeCompta) = False Then
                Return False
            End If

            If Me.Reload_VentilationsAnalytiques(modeRechargement, typeCompta) = False Then
                Return False
            End If

            If Me.Reload_Rib(modeRechargement, typeCompta) = False Then
                Return False
            End If

            If Me.Reload_Tiers(modeRechargement, typeCompta) = False Then
                Return False
            End If

            If Me.Reload_TiersExterne(modeRechargement, typeCompta) = False Then
                Return False
            End If

            If Me.Reload_EnteteLiquidation(modeRechargement, typeCompta) = False Then
                Return False
            End If

            If Me.Reload_EntetePieceVente(modeRechargement, typeCompta) = False Then
                Return False
            End If

            Return True

        End Function

        Private Function BuildCommandFromMuse(sqlBellemex As String, insertProcName As String, suivi As SuiviMajMuse, typeCompta As TypeComptaMuse) As Boolean

            If _Commands Is Nothing Then Return False

            Using worker As ComptaMuseDataWorker = ComptaMuseDataWorker.NewInstance(typeCompta)

                If worker Is Nothing Then Return False

                Dim data As DataTable = worker.GetDataTable(Nothing, CommandType.Text, sqlBellemex)

                If data Is Nothing Then Return False

                For Each row As DataRow In data.Rows

                    Dim sb As New StringBuilder()
                    sb.Append("EXEC " & insertProcName)

                    For Each column As DataColumn In data.Columns
                        ' The marker keeps DBNull apart from real values, including empty strings.
                        ' Non-null values are trimmed.
                        Dim cell As Object = row(column.ColumnName)
                        Dim value As String = If(cell Is DBNull.Value, "@@NULL@@", If(TypeOf cell Is DateTime, DirectCast(cell, DateTime).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture), Convert.ToString(cell, CultureInfo.InvariantCulture).Trim()))
                        If value <> "@@NULL@@" Then
                            Select Case column.ColumnName.ToUpperInvariant()
                                ' Amount columns. The source value may still use a comma as the
                                ' decimal separator, so it becomes a dot for SQL
                                ' Server. A new amount column needs to be added to this list.
                                Case "PUDEVE", "TA1MHT", "TA1MTT", "TA2MHT", "TA2MTT", "TA3MHT",
                                        "TA3MTT", "TARECL", "MONTTC", "TACHAN", "MOTTEU", "MOHTLI",
                                        "MOTTLI", "MORETE", "TAREMI", "MOHTDE", "MOTVDE", "MOTTDE",
                                        "CUMOAV", "MOACCO"
                                    If Not String.IsNullOrEmpty(value) Then
                                        value = value.Replace(",", ".")
                                    End If
                            End Select
                        End If

                        If value = "@@NULL@@" Then
                            sb.Append(" @{0}=NULL,".ToFormatInvariant(column))
                        Else
                            ' Single quotes are doubled so the value stays inside its SQL string
                            ' literal.
                            value = value.Replace("'", "''")
                            sb.Append(" @{0}='{1}',".ToFormatInvariant(column, value))
                        End If
                    Next

                    ' The end marker turns the trailing comma after the last parameter into the
                    ' closing semicolon. Each source query selects CdComptabilite, so every row
                    ' has at least one parameter.
                    sb.Append("@@FIN@@")
                    _Commands.Add(sb.ToString().Replace(",@@FIN@@", ";"))

                Next

                ' The row count is recorded here and is used by the tracking command added after
                ' the inserts.
                If suivi IsNot Nothing Then
                    suivi.NombreEnregistrementsTraites = data.Rows.Count
                End If

            End Using
            Return True

        End Function

        ''' <summary>
        ''' Adds the DELETE of this accounting's MS_PRD rows, one EXEC per source row, and then the
        ''' tracking command. Requires the command list created by BuildCommands.
        ''' </summary>
        Private Function Reload_Produits(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean
            Select Case modeRechargement
                Case ModeRechargementMuse.None
                    Return False
            End Select

            If _Commands Is Nothing Then Return False

            'Vider les produits de Muse de cette comptabilité
            Dim compta As Comptabilite = Comptabilite.GetComptabilite(typeCompta)

            If compta Is Nothing Then Return False

            Dim suivi As New SuiviMajMuse(compta, "MS_PRD")

            'Vide les données de cette comptabilité
            _Commands.Add("DELETE FROM muse.MS_PRD WHERE CdComptabilite='{0}';".ToFormatInvariant(compta.IdComptabilite))

            'Pour effectuer un remplacement total
            modeRechargement = ModeRechargementMuse.Complet

            'Pour le chargement, on précise la comptabilité et le compte de travail : on connait déjà ces informations lorsqu'on lit la base de données Oracle.
            Dim strSql2 As String = "SELECT '{0}' AS CdComptabilite, p.* FROM <schema>.MS_PRD p"
            ' The accounting id is added as the first selected column, so every generated EXEC
            ' passes @CdComptabilite.
            strSql2 = strSql2.ToFormatInvariant(compta.IdComptabilite)

            'copy produit
            If BuildCommandFromMuse(strSql2, "muse.sp_Sync_MS_PRD", suivi, typeCompta) = False Then
                Return False
            End If

            ' Always recorded as a complete reload, whatever mode was passed, because the table
            ' was emptied above.
            _Commands.Add(suivi.GetSqlCommand(modeRechargement))

            Return True
        End Function

        ''' <summary>
        ''' Same pattern as Reload_Produits, for MS_PRI.
        ''' </summary>
        Private Function Reload_ImputationsProduits(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean
            Select Case modeRechargement
                Case ModeRechargementMuse.None
                    Return False
            End Select

            If _Commands Is Nothing Then Return False

            Dim compta As Comptabilite = Comptabilite.GetComptabilite(typeCompta)

            If compta Is Nothing Then Return False

            Dim suivi As New SuiviMajMuse(compta, "MS_PRI")

            'Vide les données de cette comptabilité
            _Commands.Add("DELETE FROM muse.MS_PRI WHERE CdComptabilite='{0}';".ToFormatInvariant(compta.IdComptabilite))

            'Pour effectuer un remplacement total
            modeRechargement = ModeRechargementMuse.Complet

            'Pour le chargement, on précise la comptabilité et le compte de travail : on connait déjà ces informations lorsqu'on lit la base de données Oracle.
            Dim strSql2 As String = "SELECT '{0}' AS CdComptabilite, p.* FROM <schema>.MS_PRI p"
            strSql2 = strSql2.ToFormatInvariant(compta.IdComptabilite)

            If BuildCommandFromMuse(strSql2, "muse.sp_Sync_MS_PRI", suivi, typeCompta) = False Then
                Return False
            End If

            _Commands.Add(suivi.GetSqlCommand(modeRechargement))

            Return True
        End Function

        ''' <summary>
        ''' Same pattern as Reload_Produits, for MS_VAP.
        ''' </summary>
        Private Function Reload_VentilationsAnalytiques(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean
            Select Case modeRechargement
                Case ModeRechargementMuse.None
                    Return False
            End Select

            If _Commands Is Nothing Then Return False

            Dim compta As Comptabilite = Comptabilite.GetComptabilite(typeCompta)

            If compta Is Nothing Then Return False

            Dim suivi As New SuiviMajMuse(compta, "MS_VAP")

            'Vide les données de cette comptabilité
            _Commands.Add("DELETE FROM muse.MS_VAP WHERE CdComptabilite='{0}';".ToFormatInvariant(compta.IdComptabilite))

            'Pour effectuer un remplacement total
            modeRechargement = ModeRechargementMuse.Complet

            'Pour le chargement, on précise la comptabilité et le compte de travail : on connait déjà ces informations lorsqu'on lit la base de données Oracle.
            Dim strSql2 As String = "SELECT '{0}' AS CdComptabilite, v.* FROM <schema>.MS_VAP v"
            strSql2 = strSql2.ToFormatInvariant(compta.IdComptabilite)

            If BuildCommandFromMuse(strSql2, "muse.sp_Sync_MS_VAP", suivi, typeCompta) = False Then
                Return False
            End If

            _Commands.Add(suivi.GetSqlCommand(modeRechargement))

            Return True
        End Function

        ''' <summary>
        ''' Same pattern as Reload_Produits, for MS_RIB.
        ''' </summary>
        Private Function Reload_Rib(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean
            Select Case modeRechargement
                Case ModeRechargementMuse.None
                    Return False
            End Select

            If _Commands Is Nothing Then Return False

            Dim compta As Comptabilite = Comptabilite.GetComptabilite(typeCompta)

            If compta Is Nothing Then Return False

            Dim suivi As New SuiviMajMuse(compta, "MS_RIB")

            'Vide les données de cette comptabilité
            _Commands.Add("DELETE FROM muse.MS_RIB WHERE CdComptabilite='{0}';".ToFormatInvariant(compta.IdComptabilite))

            'Pour effectuer un remplacement total
            modeRechargement = ModeRechargementMuse.Complet

            'Pour le chargement, on précise la comptabilité et le compte de travail : on connait déjà ces informations lorsqu'on lit la base de données Oracle.
            Dim strSql2 As String = "SELECT '{0}' AS CdComptabilite, r.* FROM <schema>.MS_RIB r"
            strSql2 = strSql2.ToFormatInvariant(compta.IdComptabilite)

            If BuildCommandFromMuse(strSql2, "muse.sp_Sync_MS_RIB", suivi, typeCompta) = False Then
                Return False
            End If

            _Commands.Add(suivi.GetSqlCommand(modeRechargement))

            Return True
        End Function

        ''' <summary>
        ''' Same pattern as Reload_Produits, for MS_TIE.
        ''' </summary>
        Private Function Reload_Tiers(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean
            Select Case modeRechargement
                Case ModeRechargementMuse.None
                    Return False
            End Select

            If _Commands Is Nothing Then Return False

            Dim compta As Comptabilite = Comptabilite.GetComptabilite(typeCompta)

            If compta Is Nothing Then Return False

            Dim suivi As New SuiviMajMuse(compta, "MS_TIE")

            'Vide les données de cette comptabilité
            _Commands.Add("DELETE FROM muse.MS_TIE WHERE CdComptabilite='{0}';".ToFormatInvariant(compta.IdComptabilite))

            'Pour effectuer un remplacement total
            modeRechargement = ModeRechargementMuse.Complet

            'Pour le chargement, on précise la comptabilité et le compte de travail : on connait déjà ces informations lorsqu'on lit la base de données Oracle.
            Dim strSql2 As String = "SELECT '{0}' AS CdComptabilite, t.* FROM <schema>.MS_TIE t"
            strSql2 = strSql2.ToFormatInvariant(compta.IdComptabilite)

            If BuildCommandFromMuse(strSql2, "muse.sp_Sync_MS_TIE", suivi, typeCompta) = False Then
                Return False
            End If

            _Commands.Add(suivi.GetSqlCommand(modeRechargement))

            Return True
        End Function

        ''' <summary>
        ''' Same pattern as Reload_Produits, for MS_TRG.
        ''' </summary>
        Private Function Reload_TiersExterne(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean
            Select Case modeRechargement
                Case ModeRechargementMuse.None
                    Return False
            End Select

            If _Commands Is Nothing Then Return False

            Dim compta As Comptabilite = Comptabilite.GetComptabilite(typeCompta)

            If compta Is Nothing Then Return False

            Dim suivi As New SuiviMajMuse(compta, "MS_TRG")

            'Vide les données de cette comptabilité
            _Commands.Add("DELETE FROM muse.MS_TRG WHERE CdComptabilite='{0}';".ToFormatInvariant(compta.IdComptabilite))

            'Pour effectuer un remplacement total
            modeRechargement = ModeRechargementMuse.Complet

            'Pour le chargement, on précise la comptabilité et le compte de travail : on connait déjà ces informations lorsqu'on lit la base de données Oracle.
            Dim strSql2 As String = "SELECT '{0}' AS CdComptabilite, t.* FROM <schema>.MS_TRG t"
            strSql2 = strSql2.ToFormatInvariant(compta.IdComptabilite)

            If BuildCommandFromMuse(strSql2, "muse.sp_Sync_MS_TRG", suivi, typeCompta) = False Then
                Return False
            End If

            _Commands.Add(suivi.GetSqlCommand(modeRechargement))

            Return True
        End Function

        ''' <summary>
        ''' Same pattern as Reload_Produits, for MS_ENL.
        ''' </summary>
        Private Function Reload_EnteteLiquidation(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean
            Select Case modeRechargement
                Case ModeRechargementMuse.None
                    Return False
            End Select

            If _Commands Is Nothing Then Return False

            Dim compta As Comptabilite = Comptabilite.GetComptabilite(typeCompta)

            If compta Is Nothing Then Return False

            Dim suivi As New SuiviMajMuse(compta, "MS_ENL")

            'Vide les données de cette comptabilité
            _Commands.Add("DELETE FROM muse.MS_ENL WHERE CdComptabilite='{0}';".ToFormatInvariant(compta.IdComptabilite))

            'Pour effectuer un remplacement total
            modeRechargement = ModeRechargementMuse.Complet

            'Pour le chargement, on précise la comptabilité et le compte de travail : on connait déjà ces informations lorsqu'on lit la base de données Oracle.
            Dim strSql2 As String = "SELECT '{0}' AS CdComptabilite, e.* FROM <schema>.MS_ENL e"
            strSql2 = strSql2.ToFormatInvariant(compta.IdComptabilite)

            If BuildCommandFromMuse(strSql2, "muse.sp_Sync_MS_ENL", suivi, typeCompta) = False Then
                Return False
            End If

            _Commands.Add(suivi.GetSqlCommand(modeRechargement))

            Return True
        End Function

        ''' <summary>
        ''' Same pattern as Reload_Produits, for MS_PVE.
        ''' </summary>
        Private Function Reload_EntetePieceVente(modeRechargement As ModeRechargementMuse, typeCompta As TypeComptaMuse) As Boolean
            Select Case modeRechargement

                Case ModeRechargementMuse.None
                    Return False

            End Select

            If _Commands Is Nothing Then Return False

            Dim compta As Comptabilite = Comptabilite.GetComptabilite(typeCompta)

            If compta Is Nothing Then Return False

            Dim suivi As New SuiviMajMuse(compta, "MS_PVE")

            'Vide les données de cette comptabilité
            _Commands.Add("DELETE FROM muse.MS_PVE WHERE CdComptabilite='{0}';".ToFormatInvariant(compta.IdComptabilite))

            'Pour effectuer un remplacement total
            modeRechargement = ModeRechargementMuse.Complet

            'Pour le chargement, on précise la comptabilité et le compte de travail : on connait déjà ces informations lorsqu'on lit la base de données Oracle.
            Dim strSql2 As String = "SELECT '{0}' AS CdComptabilite, p.* FROM <schema>.MS_PVE p"
            strSql2 = strSql2.ToFormatInvariant(compta.IdComptabilite)

            If BuildCommandFromMuse(strSql2, "muse.sp_Sync_MS_PVE", suivi, typeCompta) = False Then
                Return False
            End If

            _Commands.Add(suivi.GetSqlCommand(modeRechargement))

            Return True

        End Function

#End Region

    End Class

End Namespace
