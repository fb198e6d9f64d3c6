' Copies rights assignments and user-profile links from applications 4 and 5 to GESTIPG_AL,
' matching profiles by their names. FillSqlCommands first stores the GESTIPG_AL id.
' IndexationProfils then builds three lookup dictionaries. CreateDroitAffecte and CreateUserProfil
' use these dictionaries to turn an old profile id into the new one through its name, so the call
' order in FillSqlCommands is required. Reads run immediately, while all INSERTs are only queued.
Imports System.Runtime.CompilerServices
Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0078To0079Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' IdApplication of GESTIPG_AL, set by GetCodeApplication before any other step.
        ''' </summary>
        Private _CdApplication As Integer
        ''' <summary>
        ''' Application 4 profiles, keyed by IdProfil and mapped to their NomProfil.
        ''' </summary>
        Private ReadOnly _DicProfils67 As New Dictionary(Of Integer, String)
        ''' <summary>
        ''' Application 5 profiles, keyed by IdProfil and mapped to their NomProfil.
        ''' </summary>
        Private ReadOnly _DicProfils68 As New Dictionary(Of Integer, String)
        ''' <summary>
        ''' GESTIPG_AL profiles, keyed the other way round (name to id), so that a name read from
        ''' the old applications gives the new IdProfil.
        ''' </summary>
        Private ReadOnly _DicProfilsAls As New Dictionary(Of String, Integer)

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 78, 79)
        End Sub

#End Region

#Region "Methods (protected)"

        Protected Overrides Sub FillSqlCommands()

            GetCodeApplication()
            IndexationProfils()
            CreateDroitAffecte()
            CreateUserProfil()

        End Sub

#End Region

#Region "Methods"

        Private Sub GetCodeApplication()
            Dim dr As DataRow = DatabaseWorker.GetDataRow(CommandType.Text, "SELECT * FROM progs.AUTH_APPLICATION WHERE CodeApplication='GESTIPG_AL';")
            _CdApplication = CInt(dr("IdApplication"))
        End Sub

        Private Sub IndexationProfils()

            ' GestIPG
            Dim idProfil As Integer
            Dim nomProfil As String

            Dim dt67 As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT * FROM progs.AUTH_PROFILS WHERE CdApplication=4;")
            For Each dr As DataRow In dt67.Rows
                idProfil = CInt(dr("IdProfil"))
                nomProfil = dr("NomProfil").ToString
                _DicProfils67.Add(idProfil, nomProfil)
            Next

            Dim dt68 As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT * FROM progs.AUTH_PROFILS WHERE CdApplication=5;")
            For Each dr As DataRow In dt68.Rows
                idProfil = CInt(dr("IdProfil"))
                nomProfil = dr("NomProfil").ToString
                _DicProfils68.Add(idProfil, nomProfil)
            Next

            Dim dtAls As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT * FROM progs.AUTH_PROFILS WHERE CdApplication={0};".ToFormatInvariant(_CdApplication))
            For Each dr As DataRow In dtAls.Rows
                idProfil = CInt(dr("IdProfil"))
                nomProfil = dr("NomProfil").ToString
                ' Because the name is the key, Add throws an ArgumentException if two GESTIPG_AL
                ' profiles share a name.
                _DicProfilsAls.Add(nomProfil, idProfil)
            Next
        End Sub

        Private Sub CreateDroitAffecte()

            Dim dt As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT * FROM progs.AUTH_DROITAFFECTE WHERE CdApplication=4;")
            For Each dr As DataRow In dt.Rows
                Dim cdProfilEnv As Integer = CInt(dr("CdProfil"))
                ' Translation through the name: old profile 12 named 'Admin' gives 'Admin', and
                ' _DicProfilsAls('Admin') gives the new id, say 57. A name missing from either
                ' dictionary throws KeyNotFoundException. The 77-to-78 update copied every
                ' application 4 profile by name.
                Dim nomProfil As String = _DicProfils67(cdProfilEnv)
                Dim cdProfil As Integer = _DicProfilsAls(nomProfil)
                ' The right type code is reused as is, since the 77-to-78 update copied type ids
                ' unchanged.
                Dim cdTypeDroit As String = dr("CdTypeDroit").ToString()
                Dim acces As Integer = CInt(dr("Acces"))
                Dim visualisation As Integer = CInt(dr("Visualisation"))
                Dim execution As Integer = CInt(dr("Execution"))
                Dim ajout As Integer = CInt(dr("Ajout"))
                Dim modification As Integer = CInt(dr("Modification"))
                Dim suppression As Integer = CInt(dr("Suppression"))

                ' {8} is the GESTIPG_AL id. The six access flags are copied from the source row
                ' without change.
                Enqueue("INSERT INTO progs.AUTH_DROITAFFECTE (CdProfil, CdApplication, CdTypeDroit, Acces, Visualisation, Execution, Ajout, Modification, Suppression) VALUES ({0}, {8}, '{1}', {2}, {3}, {4}, {5}, {6}, {7});".ToFormatInvariant(cdProfil, cdTypeDroit, acces, visualisation, execution,
                                                                                                                                                                                                                                  ajout, modification, suppression, _CdApplication))
            Next
        End Sub

        Private Sub CreateUserProfil()

            ' Liste des users actifs
            Dim allowedUsersId As New HashSet(Of Integer)
            ' Only active users receive links; the ids gathered here filter the final insert loop.
            Dim dt As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT * FROM progs.AUTH_USERS WHERE Active=1;")
            For Each dr As DataRow In dt.Rows
                allowedUsersId.Add(CInt(dr("IdUser")))
            Next

            ' Lien entre Profil et User
            Dim existsUserProfils As New HashSet(Of String)
            Dim userProfilStr As String
            Dim nomProfil As String
            Dim cdProfil As Integer
            Dim cdUser As Integer

            ' GestIPG
            Dim dt67 As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT u.* FROM progs.AUTH_USERPROFILS u INNER JOIN progs.AUTH_PROFILS p ON (u.CdProfil = p.IdProfil) WHERE p.CdApplication=4;")
            For Each dr As DataRow In dt67.Rows
                Dim idProfilEnv As Integer = CInt(dr("CdProfil"))
                nomProfil = _DicProfils67(idProfilEnv)
                cdProfil = _DicProfilsAls(nomProfil)
                cdUser = CInt(dr("CdUser"))
                userProfilStr = "{0}|{1}".ToFormat(cdUser, cdProfil)
                If Not existsUserProfils.Contains(userProfilStr) Then
                    existsUserProfils.Add(userProfilStr)
                End If
            Next

            Dim dt68 As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT u.* FROM progs.AUTH_USERPROFILS u INNER JOIN progs.AUTH_PROFILS p ON (u.CdProfil = p.IdProfil) WHERE p.CdApplication=5;")
            For Each dr As DataRow In dt68.Rows
                Dim idProfilEnv As Integer = CInt(dr("CdProfil"))
                ' Names of application 5 profiles may be missing under GESTIPG_AL. The previous
                ' version copied only application 4 profiles, so links to an unmatched name are skipped.
                nomProfil = _DicProfils68(idProfilEnv)
                If Not _DicProfilsAls.TryGetValue(nomProfil, cdProfil) Then Continue For
                cdUser = CInt(dr("CdUser"))
                userProfilStr = "{0}|{1}".ToFormat(cdUser, cdProfil)
                If Not existsUserProfils.Contains(userProfilStr) Then
                    existsUserProfils.Add(userProfilStr)
                End If
            Next

            ' Insertion des liens nécessaires
            For Each userProfil As String In existsUserProfils
                ' Splits the key back into the user id and the new profile id.
                Dim ups() As String = userProfil.Split("|"c)
                cdUser = CInt(ups(0))
                cdProfil = CInt(ups(1))

                ' Links of inactive users, and of user ids not found in AUTH_USERS, are dropped
                ' here.
                If allowedUsersId.Contains(cdUser) Then
                    Enqueue("INSERT INTO progs.AUTH_USERPROFILS (CdUser, CdProfil) VALUES ({0}, {1});".ToFormatInvariant(cdUser, cdProfil))
                End If
            Next
        End Sub

#End Region

    End Class
End Namespace
