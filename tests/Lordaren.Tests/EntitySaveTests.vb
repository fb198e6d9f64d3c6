Imports System.Reflection
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.MajIC
Imports Lordaren.Elevage.Objets.ManifElevage
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' Saves of the entities of MajIC (012), the livestock shows (009), the rights (025) and the UBE
''' import (001) through their Action_ procedure: the command and the values the data layer is
''' given, up to the server it cannot reach here.
''' </summary>
<Collection("MajIC")>
Public Class EntitySaveTests

    ''' <summary>The command a save sends and its parameters, one a line, without the journal's time stamps.</summary>
    Private Shared Function CommandSent(save As Action) As String()
        ' The journal text is cut into lines, with CR removed and empty lines dropped. Lines
        ' holding " === " are left out and indented parameter lines are trimmed. Any other line
        ' loses a time stamp prefix whose length, 24 characters, is all that the sample literal
        ' supplies, so a shorter line would make Substring throw.
        Return SavedCommands.CommandsSent(save).Replace(vbCr, "").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries) _
            .Where(Function(line) Not line.Contains(" === ")) _
            .Select(Function(line) If(line.StartsWith(" "), line.Trim(), line.Substring("2024-01-01 00:00:00.000 ".Length))).ToArray()
    End Function

    ''' <summary>A data table of text columns holding one row.</summary>
    Private Shared Function OneRow(columns As String(), ParamArray values As Object()) As DataTable
        ' Columns added by name alone are String columns. Rows.Add fills them in order, so fewer
        ' values than columns leave the rest DBNull, and a value of Nothing gives DBNull as well.
        Dim table As New DataTable()
        For Each name In columns
            table.Columns.Add(name)
        Next
        table.Rows.Add(values)
        Return table
    End Function

    <Fact>
    Public Sub MajElementSavesANewElementThroughActionMajicElements()
        Dim element As New Element With {.Titre = "BOVINS-LAIT", .NumColonne = 2, .NumLigne = 3, .Description = "Bovins"}

        Assert.Equal({"[EDE] StoredProcedure : progs.Action_MAJIC_ELEMENTS", "@MODE = I", "@IdElement = NULL", "@TypePanel = 2",
                      "@TitreLabel = BOVINS-LAIT", "@TitreElement = BOVINS-LAIT", "@NumColonne = 2", "@NumLigne = 3", "@Description = Bovins",
                      "@ProcDebut = NULL", "@ProcFin = NULL", "@DtMaj = NULL", "@NbEnr = 0", "@TpsExec = 0", "@ModeRechargement = 1"},
                     CommandSent(Sub() element.SaveToDatabase()))
    End Sub

    <Fact>
    Public Sub MajEvenementSavesANewShowThroughActionManelvEvents()
        Dim evt As New Evenement With {.Titre = "Comice 2024", .DateManifestation = New Date(2024, 9, 14), .Annee = New Annee(2024)}

        ' The year object is sent as its last two digits (2024 gives 24), and the date is written
        ' month first with a time part.
        Assert.Equal({"[EDE] StoredProcedure : ede.Action_MANELV_EVENTS", "@MODE = I", "@IdEvenement = NULL", "@CdAnnee = 24",
                      "@Titre = Comice 2024", "@DateEvt = 09/14/2024 00:00:00"},
                     CommandSent(Sub() evt.SaveToDatabase()))
    End Sub

    ''' <summary>The organisations are those of the cache, so that no server is asked for them.</summary>
    <Fact>
    Public Sub MajProfilsUserSavesAChangedUserThroughActionAuthUsers()
        ' The private static organisation cache is swapped for a dictionary of two organisations,
        ' built through its non-public nested type, so the user's organisation codes resolve
        ' without a server.
        Dim cache As FieldInfo = GetType(Organisme).GetField("_DicRefOrganisme", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim previous As Object = cache.GetValue(Nothing)
        cache.SetValue(Nothing, Activator.CreateInstance(GetType(Organisme).GetNestedType("OrganismeDictionary", BindingFlags.NonPublic),
                                                        New Object() {New Organisme() {New Organisme With {.IdOrganisme = "EDE67"}, New Organisme With {.IdOrganisme = "GDS67"}}}))
        Try
            Dim users = RegisteredUserCollection.NewInstance()
            ' The one row is loaded as an existing user, and the Nothing given for Domaine becomes
            ' DBNull, which is sent as an empty value.
            users.Fill(True, OneRow({"IdUser", "Active", "WindowsIdentity", "Domaine", "NomCourt", "Nom", "Prenom", "CdOrganisme", "AllowedOrganismes", "Courriel"},
                                    "12", "1", "dupont", Nothing, "jdupont", "Dupont", "Jean", "EDE67", "EDE67;GDS67", "j.dupont@example.org"))
            Dim user As RegisteredUser = users.Single()
            ' Changing a field of a loaded user is what makes the save an update (MODE U) keyed by
            ' @IdUser 12.
            user.Courriel = "jean.dupont@example.org"

            ' Identity, short name and surname go in upper case while the first name keeps its
            ' case; the last parameter has no column in the row and is sent empty.
            Assert.Equal({"[EDE] StoredProcedure : progs.Action_AUTH_USERS", "@MODE = U", "@IdUser = 12", "@Active = 1", "@WindowsIdentity = DUPONT",
                          "@Domaine =", "@NomCourt = JDUPONT", "@Nom = DUPONT", "@Prenom = Jean", "@CdOrganisme = EDE67",
                          "@AllowedOrganismes = EDE67;GDS67", "@Courriel = jean.dupont@example.org", "@IdentifiantBellemex ="},
                         CommandSent(Sub() user.SaveToDatabase()))
        Finally
            ' The earlier cache is restored even if the save fails. The MajIC collection makes
            ' xUnit run these tests one at a time, which this swap of shared static state relies
            ' on.
            cache.SetValue(Nothing, previous)
        End Try
    End Sub

    ''' <summary>An identity finds its own user before one it begins; a name cut to 10 characters still finds its user.</summary>
    <Fact>
    Public Sub GetUserGivesTheUserOfThatIdentity()
        Dim users = {New RegisteredUser With {.WindowsIdentity = "DOMAINE\DUPONTEL"}, New RegisteredUser With {.WindowsIdentity = "DOMAINE\DUPONT"},
                     New RegisteredUser With {.WindowsIdentity = "DOMAINE\MARTINEZLOPEZ"}}
        Dim cache As FieldInfo = GetType(RegisteredUser).GetField("_DicRefUsers", BindingFlags.Static Or BindingFlags.NonPublic)
        ' The user cache becomes an instance of its own field type built from the three users, so
        ' GetUser searches only them.
        cache.SetValue(Nothing, Activator.CreateInstance(cache.FieldType, New Object() {users}))
        Try
            ' The lookup ignores case and prefers the exact name: DUPONTEL also begins with
            ' DUPONT, yet the second user is the one returned.
            Assert.Same(users(1), RegisteredUser.GetUser("domaine\dupont"))
            ' MARTINEZLO is the first 10 characters of the stored name MARTINEZLOPEZ, and it still
            ' finds that user.
            Assert.Same(users(2), RegisteredUser.GetUser("DOMAINE\MARTINEZLO"))
        Finally
            ' Clearing the cache keeps the three test users out of later tests that read it.
            cache.SetValue(Nothing, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ImportationCalculUbeSavesAnImportedHerdThroughActionCalculUbe()
        Dim ube = ImportCalculUbeCollection.NewInstance()
        ' The table has 19 columns but only 10 values. Cells that are Nothing or lie past the
        ' tenth value are sent as 0, and the tenth value, 40, goes to @NbOvinsLait.
        ube.Fill(True, False, OneRow({"Cheptel", "Cotisation_bovine (€)", "Cotisation_ovine (€)", "Cotisation_caprine (€)", "Nb Jr _Vache", "Nb Jr _Mâle", "Nb Jr _Génisse",
                                      "UBE bovin _vache", "UBE bovin_autre", "REOLAN", "REOVAN", "EFOEAP", "UBE Ovin _reproducteur", "UBE Ovin_engraisseur",
                                      "RECAAN", "RECVAN", "EFCEAP", "UBE Caprin _reproducteur", "UBE caprin_engraisseur"},
                                     "FR67123456", "125.50", Nothing, Nothing, "3650", Nothing, Nothing, "10.25", Nothing, "40"))
        Dim herd As ImportCalculUbe = ube.Single()
        ' @CdAnnee comes from the year set after loading, so 2023 gives 23.
        herd.Annee = New Annee(2023)

        ' The herd number is split, so FR67123456 gives @CpCheptel FR and @NumCheptel 67123456,
        ' and its first two digits, 67, come back as @Departement. The value 125.50 keeps its two
        ' decimals as written in the cell.
        Assert.Equal({"[EDE] StoredProcedure : stats.Action_CALCUL_UBE", "@MODE = I", "@CpCheptel = FR", "@NumCheptel = 67123456", "@CdAnnee = 23",
                      "@CotisationBovine = 125.50", "@CotisationOvine = 0", "@CotisationCaprine = 0", "@NbJoursVache = 3650", "@NbJoursMale = 0",
                      "@NbJoursGenisse = 0", "@UbeVache = 10.25", "@UbeAutresBovins = 0", "@NbOvinsLait = 40", "@NbOvinsViande = 0", "@NbOvinsEngrais = 0",
                      "@UbeOvinsRepro = 0", "@UbeOvinsEngrais = 0", "@NbCaprinsLait = 0", "@NbCaprinsViande = 0", "@NbCaprinsEngrais = 0",
                      "@UbeCaprinsRepro = 0", "@UbeCaprinsEngrais = 0", "@Departement = 67"},
                     CommandSent(Sub() herd.SaveToDatabase()))
    End Sub

End Class
