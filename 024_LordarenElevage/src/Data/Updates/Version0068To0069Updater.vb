' Moves the rows of the four ede.FESTIVAL tables into the event objects of Objets.ManifElevage,
' then removes the old tables, the view and the procedures. ExecuteCodeBeforeCommit runs
' Move_Festival, Move_Race, Move_Section and Move_Bovin in that order, because each later step
' looks up new ids that an earlier step stored in the dictionary fields. Each source row becomes a
' new object saved by its own SaveToDatabase, and its old id is mapped to the new one. After all
' moves succeed, the old rows are deleted by the mapped ids, the tables must then be empty, and
' only then are the old objects dropped.
Imports GallaTor.Data.SqlServer
Imports Lordaren.Elevage.Objets.Belterex
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0068To0069Updater
        Inherits BaseSqlServerUpdater

#Region "Fields"

        ''' <summary>
        ''' Maps each old FESTIVAL.IDFestival to the IdEvenement of the Evenement created for it.
        ''' Every later move step reads it, and its keys drive the final FESTIVAL delete.
        ''' </summary>
        Private ReadOnly _DicFestival As New Generic.Dictionary(Of Integer, Integer)
        ''' <summary>
        ''' Maps the key "CdFestival¤Race" to the IdGroupe of the Groupe made for it. Move_Race
        ''' fills it and Move_Section extends it for races that had no FESTIVAL_RACE row, so each
        ''' festival and race pair ends with one group.
        ''' </summary>
        Private ReadOnly _DicRace As New Generic.Dictionary(Of String, Integer)
        ''' <summary>
        ''' Maps old FESTIVAL_SECTION.IDSection to the new IdSection. Move_Bovin reads it to attach
        ''' animals to their moved section.
        ''' </summary>
        Private ReadOnly _DicSection As New Generic.Dictionary(Of Integer, Integer)
        ''' <summary>
        ''' Maps old FESTIVAL_BOVIN.IDBovin to the new IdBovin. Only its keys are used, to delete
        ''' the moved rows.
        ''' </summary>
        Private ReadOnly _DicBovin As New Generic.Dictionary(Of Integer, Integer)

#End Region

#Region " Constructeurs "

        Public Sub New()
            ' Builds the base updater with a fresh data worker, a new checker and the version pair
            ' 68 to 69.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 68, 69)
        End Sub

#End Region

#Region "Méthodes générées"

        ''' <summary>
        ''' Adds no SQL commands. This update's work is done in code by ExecuteCodeBeforeCommit.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
        End Sub

#End Region

#Region " Code non généré "

        ''' <summary>
        ''' Runs the migration as one chain of steps. When a step returns False, this method returns
        ''' False at once and no later step runs.
        ''' </summary>
        Protected Overrides Function ExecuteCodeBeforeCommit() As Boolean
            ' Order matters: Move_Race needs _DicFestival, Move_Section needs _DicFestival and
            ' _DicRace, and Move_Bovin needs _DicFestival and _DicSection.
            If Not Move_Festival() Then Return False
            If Not Move_Race() Then Return False
            If Not Move_Section() Then Return False
            If Not Move_Bovin() Then Return False

            ' Old rows are deleted only by ids that were moved, dependent rows first: animals,
            ' sections, races, then the festivals they refer to through CdFestival.
            For Each i As Integer In _DicBovin.Keys
                If Not ExecuteSql("DELETE FROM ede.FESTIVAL_BOVIN WHERE IDBovin={0};", i) Then Return False
            Next
            For Each i As Integer In _DicSection.Keys
                If Not ExecuteSql("DELETE FROM ede.FESTIVAL_SECTION WHERE IDSection={0};", i) Then Return False
            Next
            ' _DicRace also holds keys that Move_Section added for races with no FESTIVAL_RACE
            ' row. Their delete matches no row.
            For Each s As String In _DicRace.Keys
                ' Keys have the form "CdFestival¤Race", for example "12¤34", so keyParts(0) is the
                ' old event id and keyParts(1) is the race code. Both go in as parameters.
                Dim keyParts() As String = Strings.Split(s, "¤")
                If Not DatabaseWorker.ExecuteNonQuery(Nothing, CommandType.Text,
                                                      "DELETE FROM ede.FESTIVAL_RACE WHERE CdFestival=@CdFestival AND Race=@Race;",
                                                      New SqlParameter("@CdFestival", keyParts(0)),
                                                      New SqlParameter("@Race", keyParts(1))).Success Then Return False
            Next
            For Each i As Integer In _DicFestival.Keys
                If Not ExecuteSql("DELETE FROM ede.FESTIVAL WHERE IDFestival={0};", i) Then Return False
            Next

            ' Guard before any drop: the four counts are summed, so a single row left over, such
            ' as an animal whose id was never moved, makes the update return False and the tables
            ' stay.
            If CInt(DatabaseWorker.ExecuteScalar(Nothing, CommandType.Text, "SELECT COUNT(*) FROM ede.FESTIVAL_BOVIN;")) +
               CInt(DatabaseWorker.ExecuteScalar(Nothing, CommandType.Text, "SELECT COUNT(*) FROM ede.FESTIVAL_SECTION;")) +
               CInt(DatabaseWorker.ExecuteScalar(Nothing, CommandType.Text, "SELECT COUNT(*) FROM ede.FESTIVAL_RACE;")) +
               CInt(DatabaseWorker.ExecuteScalar(Nothing, CommandType.Text, "SELECT COUNT(*) FROM ede.FESTIVAL;")) > 0 Then
                Return False
            End If

            ' The view and the procedures named after the festival tables are dropped before the
            ' tables themselves.
            If Not ExecuteSql("DROP VIEW ede.V_FESTIVAL_BOVIN_DONNEES;") Then Return False

            If Not ExecuteSql("DROP PROCEDURE ede.Action_FESTIVAL_BOVIN;") Then Return False
            If Not ExecuteSql("DROP PROCEDURE ede.sp_get_FESTIVAL_BOVIN;") Then Return False
            If Not ExecuteSql("DROP PROCEDURE ede.sp_get_FESTIVAL_BOVIN_Manif;") Then Return False

            If Not ExecuteSql("DROP PROCEDURE ede.Action_FESTIVAL_SECTION;") Then Return False
            If Not ExecuteSql("DROP PROCEDURE ede.Action_FESTIVAL_RACE;") Then Return False
            If Not ExecuteSql("DROP PROCEDURE ede.Action_FESTIVAL;") Then Return False

            ' Tables go in the same order as the deletes above, with FESTIVAL last.
            If Not ExecuteSql("DROP TABLE ede.FESTIVAL_BOVIN;") Then Return False
            If Not ExecuteSql("DROP TABLE ede.FESTIVAL_SECTION;") Then Return False
            If Not ExecuteSql("DROP TABLE ede.FESTIVAL_RACE;") Then Return False
            If Not ExecuteSql("DROP TABLE ede.FESTIVAL;") Then Return False

            ' Removes the reference row coded FEBOCA from ref.REF_DIVERS as the final cleanup.
            If Not ExecuteSql("DELETE FROM ref.REF_DIVERS WHERE CodeRef='FEBOCA';") Then Return False

            ' Reached only when every step above succeeded. The base result then becomes the
            ' result.
            Return MyBase.ExecuteCodeBeforeCommit
        End Function

        ''' <summary>
        ''' Creates one Evenement for each FESTIVAL row, copying title, date and year. Returns False
        ''' at the first save that fails.
        ''' </summary>
        Private Function Move_Festival() As Boolean
            Dim dTable As DataTable = DatabaseWorker.GetDataTable(Nothing, CommandType.Text, "SELECT * FROM ede.FESTIVAL;")

            For Each dRow As DataRow In dTable.Rows
                Dim newEvent As New Objets.ManifElevage.Evenement
                newEvent.Titre = dRow.Item("NomFestival").ToString
                ' The Date column is converted with no null test, so each FESTIVAL row must have a
                ' date.
                newEvent.DateManifestation = CDate(dRow.Item("Date"))
                ' The stored year code is an offset from 2000, so CdAnnee 15 becomes year 2015.
                newEvent.Annee = New GallaTor.Objets.References.Annee(2000 + CType(dRow.Item("CdAnnee"), Integer))

                If Not newEvent.SaveToDatabase() Then Return False

                ' Read after the save so the new event's id is recorded. A repeated IDFestival
                ' would make Add throw.
                _DicFestival.Add(CType(dRow.Item("IDFestival"), Integer), newEvent.IdEvenement)
            Next

            Return True
        End Function

        ''' <summary>
        ''' Turns each FESTIVAL_RACE row into a Groupe under the event already created for its
        ''' CdFestival.
        ''' </summary>
        Private Function Move_Race() As Boolean
            Dim dTable As DataTable = DatabaseWorker.GetDataTable(Nothing, CommandType.Text, "SELECT * FROM ede.FESTIVAL_RACE;")

            For Each dRow As DataRow In dTable.Rows
                Dim newGroup As New Objets.ManifElevage.Groupe
                ' Indexing the dictionary throws KeyNotFoundException when the row names a
                ' festival that Move_Festival did not move.
                newGroup.CodeEvenement = _DicFestival(CType(dRow.Item("CdFestival"), Integer))
                newGroup.CodeRace = dRow.Item("Race").ToString
                newGroup.Ordre = CType(dRow.Item("Ordre"), Integer)
                newGroup.Titre = dRow.Item("NomRace").ToString

                If Not newGroup.SaveToDatabase() Then Return False

                ' Joins festival and race with ¤, so festival 7 and race "66" give "7¤66".
                ' Move_Section builds the same key from its own columns to find this group.
                Dim key As String =
                    GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0}¤{1}",
                                                                             dRow.Item("CdFestival"),
                                                                             dRow.Item("Race"))
                _DicRace.Add(key, newGroup.IdGroupe)
            Next

            Return True
        End Function

        ''' <summary>
        ''' Moves each FESTIVAL_SECTION row into a Section. It finds the section's Groupe by
        ''' festival and RaceSection, or creates one when Move_Race made none.
        ''' </summary>
        Private Function Move_Section() As Boolean
            Dim dTable As DataTable = DatabaseWorker.GetDataTable(Nothing, CommandType.Text, "SELECT * FROM ede.FESTIVAL_SECTION;")

            For Each dRow As DataRow In dTable.Rows
                Dim key As String =
                    GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0}¤{1}",
                                                                             dRow.Item("CdFestival"),
                                                                             dRow.Item("RaceSection"))
                Dim idGroup As Integer

                ' For a section of festival 7 with RaceSection "66", the key "7¤66" finds the
                ' group Move_Race saved. An unknown pair falls to the Else branch.
                If _DicRace.ContainsKey(key) Then
                    idGroup = _DicRace.Item(key)
                Else
                    Dim newGroup As New Objets.ManifElevage.Groupe
                    newGroup.CodeEvenement = _DicFestival(CType(dRow.Item("CdFestival"), Integer))
                    newGroup.CodeRace = dRow.Item("RaceSection").ToString
                    ' A group made here has no source order or name, so it gets order 1 and takes
                    ' the section's description as its title.
                    newGroup.Ordre = 1
                    newGroup.Titre = dRow.Item("Description").ToString

                    If Not newGroup.SaveToDatabase() Then Return False

                    ' Adding the key lets later sections of the same festival and race reuse this
                    ' group instead of creating another.
                    _DicRace.Add(key, newGroup.IdGroupe)
                    idGroup = newGroup.IdGroupe
                End If

                ' A null Sexe becomes Indéfini. Any other value is cast straight to the Sexe
                ' enumeration.
                Dim sexe As Sexe = If(dRow.IsNull("Sexe"), Sexe.Indéfini, CType(dRow.Item("Sexe"), Sexe))

                Dim newSection As New Objets.ManifElevage.Section()
                newSection.CodeGroupe = idGroup
                newSection.NumOrdre = CInt(dRow.Item("NumOrdre"))
                newSection.Description = dRow.Item("Description").ToString
                ' The old one-letter category is converted using the section's race. See
                ' ConvertCategorie.
                newSection.CodeCategorie = ConvertCategorie(Race.GetRace(dRow.Item("RaceSection").ToString), dRow.Item("Categorie").ToString)
                newSection.Sexe = sexe
                newSection.NumeroLactationMinimum = 0
                newSection.NumeroLactationMaximum = 0

                If Not newSection.SaveToDatabase() Then Return False

                _DicSection.Add(CType(dRow.Item("IDSection"), Integer), newSection.IdSection)
            Next

            Return True
        End Function

        ''' <summary>
        ''' Moves each FESTIVAL_BOVIN row into a BovinPresente under the new event. It copies
        ''' identity, parentage, holder and one milk-performance block, saves the record, then sets
        ''' its authors and removes its alerts.
        ''' </summary>
        Private Function Move_Bovin() As Boolean
            Dim dTable As DataTable = DatabaseWorker.GetDataTable(Nothing, CommandType.Text, "SELECT * FROM ede.FESTIVAL_BOVIN;")

            For Each dRow As DataRow In dTable.Rows
                ' PrepareBovin has already replaced nulls with 0, empty text or default dates, so
                ' the tests below compare against those defaults.
                Dim bovin As FestivalBovin = PrepareBovin(dRow)

                ' Loads the new event by its mapped id. Its DateManifestation is compared with the
                ' first calving date further down.
                Dim newPresente As New Objets.ManifElevage.BovinPresente(Objets.ManifElevage.Evenement.Load(_DicFestival(bovin.CdFestival)))
                ' A Nothing result changes how the work number and the first calving date are
                ' filled below.
                Dim newBovin As Objets.Belterex.Bovin = Objets.Belterex.Bovin.Load(bovin.NumeroBovin)

                ' CdSection 0 stands for a null section, so such an animal gets no section. Any
                ' other value must be a moved section, or the lookup throws.
                If bovin.CdSection <> 0 Then
                    newPresente.IntegerSection(Objets.ManifElevage.Section.Load(_DicSection(bovin.CdSection)))
                End If

                newPresente.NumeroOrdre = bovin.NumOrdre
                newPresente.NumeroBovin = bovin.NumeroBovin
                newPresente.CodeCategorie = ConvertCategorie(Race.GetRace(bovin.RaceSujet), bovin.Categorie)
                newPresente.NumeroLactationEnCours = bovin.LactSujetNumLactEnCours
                newPresente.Sexe = bovin.Sexe

                ' If the animal is not in the Belterex herd, the work number is the last four
                ' characters of the trimmed national number. For example, "FR1234567890" gives
                ' "7890". A number shorter than four characters makes Substring throw.
                If newBovin Is Nothing Then
                    Dim num As String = newPresente.NumeroBovin.NumeroNational.Trim
                    newPresente.NumeroTravail = num.Substring(num.Length - 4, 4)
                Else
                    newPresente.NumeroTravail = newBovin.NumTravail
                End If
                newPresente.DateNaissance = bovin.DtNaiss
                newPresente.NomBovin = bovin.Nom

                newPresente.RaceSujet = Race.GetRace(bovin.RaceSujet)

                newPresente.NumeroMere = bovin.Mere
                newPresente.NomMere = bovin.NomMere
                newPresente.RaceMere = Race.GetRace(bovin.RaceMere)

                newPresente.NumeroPere = bovin.Pere
                newPresente.NomPere = bovin.NomPere
                newPresente.RacePere = Race.GetRace(bovin.RacePere)

                newPresente.NomGrandPereMaternel = bovin.NomGrandPereMaternel

                newPresente.DateDerniereIA = bovin.DtDerniereIA
                newPresente.DateDernierVelage = bovin.DtDernierVelage
                ' The first calving date comes from the loaded animal only when it is set and
                ' earlier than the event date. A calving on or after the event date, or no loaded
                ' animal, leaves it Nothing.
                newPresente.DatePremierVelage =
                    If(newBovin IsNot Nothing AndAlso _
                               newBovin.DatePremierVelage <> Nothing AndAlso _
                               newBovin.DatePremierVelage < newPresente.Evenement.DateManifestation,
                       newBovin.DatePremierVelage,
                       Nothing)

                newPresente.NumeroTiersDetenteur = bovin.NumChepDet
                newPresente.NomCheptelDetenteur = bovin.NomChepDet
                newPresente.Adr1CheptelDetenteur = bovin.Adr1ChepDet
                newPresente.Adr2CheptelDetenteur = bovin.Adr2ChepDet
                newPresente.CodePostalCheptelDetenteur = bovin.CPostChepDet
                newPresente.VilleCheptelDetenteur = bovin.VilleChepDet

                ' One performance block is picked, first match wins: the animal's own lactation
                ' (ML), else the mother's (MLM), else a PrimipareDateCtl (MC or FV), else XX. For
                ' example, LactSujetNumLact 0 with LactMereNumLact 2 gives MLM.
                If bovin.LactSujetNumLact <> 0 Then
                    newPresente.TypePerformanceLaitiere = "ML"

                    newPresente.PerfLaitNumeroLactation = bovin.LactSujetNumLact
                    newPresente.PerfLaitDureeLactation = bovin.LactSujetDureeLact
                    ' Duration is capped at 305, so a 320-day lactation is stored as 305. The
                    ' mother's branch applies the same cap.
                    If newPresente.PerfLaitDureeLactation > 305 Then
                        newPresente.PerfLaitDureeLactation = 305
                    End If
                    newPresente.PerfLaitProduction305Jours = bovin.LactSujetLait305j
                    ' The stored TB and TA values are divided by ten, so 412 becomes 41.2. The
                    ' 305-day production is copied as is.
                    newPresente.PerfLaitTB305Jours = CDec(bovin.LactSujetTB305j / 10)
                    newPresente.PerfLaitTA305Jours = CDec(bovin.LactSujetTA305j / 10)

                    newPresente.PerfLaitDateControle = Nothing
                    newPresente.PerfLaitProdMeilleurControle = Nothing

                ElseIf bovin.LactMereNumLact <> 0 Then
                    newPresente.TypePerformanceLaitiere = "MLM"

                    newPresente.PerfLaitNumeroLactation = bovin.LactMereNumLact
                    newPresente.PerfLaitDureeLactation = bovin.LactMereDureeLact
                    If newPresente.PerfLaitDureeLactation > 305 Then
                        newPresente.PerfLaitDureeLactation = 305
                    End If
                    newPresente.PerfLaitProduction305Jours = bovin.LactMereLait305j
                    newPresente.PerfLaitTB305Jours = CDec(bovin.LactMereTB305j / 10)
                    newPresente.PerfLaitTA305Jours = CDec(bovin.LactMereTA305j / 10)

                    newPresente.PerfLaitDateControle = Nothing
                    newPresente.PerfLaitProdMeilleurControle = Nothing

                ElseIf bovin.PrimipareDateCtl <> Nothing Then

                    ' With only a control date, the record gets lactation 1 and no 305-day
                    ' figures.
                    newPresente.PerfLaitNumeroLactation = 1
                    newPresente.PerfLaitDureeLactation = 0
                    newPresente.PerfLaitProduction305Jours = 0
                    newPresente.PerfLaitTB305Jours = Nothing
                    newPresente.PerfLaitTA305Jours = Nothing
                    newPresente.PerfLaitDateControle = bovin.PrimipareDateCtl

                    If bovin.PrimipareAvecLait Then
                        newPresente.TypePerformanceLaitiere = "MC"
                        ' The best control milk is also divided by ten, so 285 gives 28.5.
                        newPresente.PerfLaitProdMeilleurControle = CDec(bovin.PrimipareMeilleurLait / 10)
                    Else
                        newPresente.TypePerformanceLaitiere = "FV"
                        newPresente.PerfLaitProdMeilleurControle = Nothing
                    End If

                Else
                    ' No milk data at all gives type XX with zeros and empty values.
                    newPresente.TypePerformanceLaitiere = "XX"
                    newPresente.PerfLaitNumeroLactation = 0
                    newPresente.PerfLaitDureeLactation = 0
                    newPresente.PerfLaitProduction305Jours = 0
                    newPresente.PerfLaitTB305Jours = Nothing
                    newPresente.PerfLaitTA305Jours = Nothing

                    newPresente.PerfLaitDateControle = Nothing
                    newPresente.PerfLaitProdMeilleurControle = Nothing
                End If

                ' The save gives newPresente its IdBovin, which the two statements below use.
                If Not newPresente.SaveToDatabase() Then Return False

                'Et on met à jour l'Auteur de création correctement.
                If Not ExecuteSql("UPDATE ede.MANELV_BOVINS SET UCRE='SYSTEM', UMAJ='SYSTEM' WHERE IdBovin={0};", newPresente.IdBovin) Then Return False
                'Et on efface les alertes
                If Not ExecuteSql("DELETE FROM ede.MANELV_ALERTES WHERE CdBovin={0};", newPresente.IdBovin) Then Return False

                ' Records old id to new id. A repeated IDBovin would make Add throw.
                _DicBovin.Add(bovin.IDBovin, newPresente.IdBovin)
            Next

            Return True
        End Function

        ''' <summary>
        ''' Maps an old one-letter category to a two-letter code by the race's production type. V
        ''' gives VL or VA, and G or P give GL or GA. A BIM race uses the L codes only when its code
        ''' is 57. Letters not matched inside BV, BL or BIM fall through to the checks below, so a
        ''' BV race with "I" gives "IN", while Aucune and every other type return "--" at once.
        ''' </summary>
        Private Shared Function ConvertCategorie(ByVal oldRace As Race, ByVal oldCat As String) As String
            If Not (oldRace Is Nothing) Then
                Select Case oldRace.TypeProductionEde67
                    Case TypeProduction.BV
                        If oldCat = "V" Then
                            Return "VL"
                        ElseIf oldCat = "G" Or oldCat = "P" Then
                            Return "GL"
                        End If
                    Case TypeProduction.BL
                        If oldCat = "V" Then
                            Return "VA"
                        ElseIf oldCat = "G" Or oldCat = "P" Then
                            Return "GA"
                        End If
                    Case TypeProduction.BIM
                        If oldRace.CodeRace = "57" Then
                            If oldCat = "V" Then
                                Return "VL"
                            ElseIf oldCat = "G" Or oldCat = "P" Then
                                Return "GL"
                            End If
                        Else
                            If oldCat = "V" Then
                                Return "VA"
                            ElseIf oldCat = "G" Or oldCat = "P" Then
                                Return "GA"
                            End If
                        End If
                    Case TypeProduction.Aucune
                        Return "--"
                    Case Else
                        Return "--"
                End Select
            End If

            ' Reached with a null race, or with an unmatched letter for BV, BL or BIM. "I" gives
            ' "IN", and anything else, "*" included, gives "--".
            If oldCat = "I" Then
                Return "IN"
            ElseIf oldCat = "*" Then
                Return "--"
            End If

            Return "--"
        End Function

        ''' <summary>
        ''' Formats the arguments into the SQL text with invariant culture and runs it as plain
        ''' text, returning only the Success flag. In this class it receives only integer ids.
        ''' </summary>
        Private Function ExecuteSql(ByVal commandText As String, ByVal ParamArray args() As Object) As Boolean
            Return DatabaseWorker.ExecuteNonQuery(Nothing, CommandType.Text, GallaTor.Extensions.StringExtensions.ToFormatInvariant(commandText, args)).Success
        End Function

        ''' <summary>
        ''' Copies one FESTIVAL_BOVIN row into a FestivalBovin, replacing nulls with 0, empty text,
        ''' Nothing or default dates. A parent or holder identifier is built only when both of its
        ''' columns are non-null. Names are trimmed but race codes are not. Sexe and
        ''' PrimipareAvecLait are read with no null test, so those columns must hold values.
        ''' </summary>
        Private Shared Function PrepareBovin(ByVal dRow As DataRow) As FestivalBovin
            Return New FestivalBovin() With
            {
                .IDBovin = CType(dRow.Item("IDBovin"), Integer),
                .CdFestival = CType(dRow.Item("CdFestival"), Integer),
                .CdSection = If(dRow.IsNull("CdSection"), 0, CType(dRow.Item("CdSection"), Integer)),
                .NumOrdre = If(dRow.IsNull("NumOrdre"), String.Empty, dRow.Item("NumOrdre").ToString),
                .Categorie = If(dRow.IsNull("Categorie"), String.Empty, dRow.Item("Categorie").ToString),
                .NumeroBovin = New IdentifiantBovin(dRow.Item("CpBovin").ToString, dRow.Item("Bovin").ToString),
                .DtNaiss = If(dRow.IsNull("DtNaiss"), Nothing, CDate(dRow.Item("DtNaiss"))),
                .Sexe = CType(CInt(dRow.Item("Sexe")), Sexe),
                .Nom = If(dRow.IsNull("Nom"), "", dRow.Item("Nom").ToString.Trim),
                .RaceSujet =
                    If(dRow.IsNull("RaceSujet") OrElse _
                            String.IsNullOrEmpty(dRow.Item("RaceSujet").ToString),
                        String.Empty,
                        dRow.Item("RaceSujet").ToString),
                .Mere =
                    If(Not dRow.IsNull("CpMere") And Not dRow.IsNull("NumMere"),
                        New IdentifiantBovin(dRow.Item("CpMere").ToString.Trim, dRow.Item("NumMere").ToString.Trim),
                        Nothing),
                .NomMere = If(dRow.IsNull("NomMere"), "", dRow.Item("NomMere").ToString.Trim),
                .RaceMere =
                    If(dRow.IsNull("RaceMere") OrElse _
                            String.IsNullOrEmpty(dRow.Item("RaceMere").ToString),
                        String.Empty,
                        dRow.Item("RaceMere").ToString),
                .Pere =
                    If(Not dRow.IsNull("CpPere") And Not dRow.IsNull("NumPere"),
                        New IdentifiantBovin(dRow.Item("CpPere").ToString.Trim, dRow.Item("NumPere").ToString.Trim),
                        Nothing),
                .NomPere = If(dRow.IsNull("NomPere"), "", dRow.Item("NomPere").ToString.Trim),
                .RacePere =
                    If(dRow.IsNull("RacePere") OrElse _
                            String.IsNullOrEmpty(dRow.Item("RacePere").ToString),
                        String.Empty,
                        dRow.Item("RacePere").ToString),
                .NomGrandPereMaternel =
                    If(dRow.IsNull("NomGrandPereMaternel"), "", dRow.Item("NomGrandPereMaternel").ToString.Trim),
                .DtDerniereIA = If(dRow.IsNull("DtDerniereIA"), Nothing, CDate(dRow.Item("DtDerniereIA"))),
                .DtDernierVelage = If(dRow.IsNull("DtDernierVelage"), Nothing, CDate(dRow.Item("DtDernierVelage"))),
                .NumChepDet =
                    If(Not dRow.IsNull("CpChepDet") And Not dRow.IsNull("NumChepDet"),
                        New IdentifiantCheptel(dRow.Item("CpChepDet").ToString, dRow.Item("NumChepDet").ToString),
                        Nothing),
                .NomChepDet = If(dRow.IsNull("NomChepDet"), String.Empty, dRow.Item("NomChepDet").ToString),
                .Adr1ChepDet = If(dRow.IsNull("Adr1ChepDet"), String.Empty, dRow.Item("Adr1ChepDet").ToString),
                .Adr2ChepDet = If(dRow.IsNull("Adr2ChepDet"), String.Empty, dRow.Item("Adr2ChepDet").ToString),
                .CPostChepDet = If(dRow.IsNull("CPostChepDet"), String.Empty, dRow.Item("CPostChepDet").ToString),
                .VilleChepDet = If(dRow.IsNull("VilleChepDet"), String.Empty, dRow.Item("VilleChepDet").ToString),
                .PrimipareMeilleurLait = If(dRow.IsNull("PrimipareMeilleurLait"), 0, CType(dRow.Item("PrimipareMeilleurLait"), Integer)),
                .PrimipareDateCtl = If(dRow.IsNull("PrimipareDateCtl"), Nothing, CDate(dRow.Item("PrimipareDateCtl"))),
                .PrimipareAvecLait = CBool(dRow.Item("PrimipareAvecLait")),
                .LactMereNumLact = If(dRow.IsNull("LactMereNumLact"), CShort(0), CType(dRow.Item("LactMereNumLact"), Short)),
                .LactMereDureeLact = If(dRow.IsNull("LactMereDureeLact"), CShort(0), CType(dRow.Item("LactMereDureeLact"), Short)),
                .LactMereLait305j = If(dRow.IsNull("LactMereLait305j"), 0, CType(dRow.Item("LactMereLait305j"), Integer)),
                .LactMereTB305j = If(dRow.IsNull("LactMereTB305j"), CShort(0), CType(dRow.Item("LactMereTB305j"), Short)),
                .LactMereTA305j = If(dRow.IsNull("LactMereTA305j"), CShort(0), CType(dRow.Item("LactMereTA305j"), Short)),
                .LactSujetNumLact = If(dRow.IsNull("LactSujetNumLact"), CShort(0), CType(dRow.Item("LactSujetNumLact"), Short)),
                .LactSujetDureeLact = If(dRow.IsNull("LactSujetDureeLact"), CShort(0), CType(dRow.Item("LactSujetDureeLact"), Short)),
                .LactSujetLait305j = If(dRow.IsNull("LactSujetLait305j"), 0, CType(dRow.Item("LactSujetLait305j"), Integer)),
                .LactSujetTB305j = If(dRow.IsNull("LactSujetTB305j"), CShort(0), CType(dRow.Item("LactSujetTB305j"), Short)),
                .LactSujetTA305j = If(dRow.IsNull("LactSujetTA305j"), CShort(0), CType(dRow.Item("LactSujetTA305j"), Short)),
                .LactSujetNumLactEnCours = If(dRow.IsNull("LactSujetNumLactEnCours"), CShort(0), CType(dRow.Item("LactSujetNumLactEnCours"), Short))
            }
        End Function

#End Region

#Region " Sous-classes "

        ''' <summary>
        ''' Typed copy of one FESTIVAL_BOVIN row. Date fields hold the default Date when the source
        ''' was null, and Move_Bovin tests them with &lt;&gt; Nothing.
        ''' </summary>
        Private NotInheritable Class FestivalBovin

            Public Property IDBovin As Integer
            Public Property CdFestival As Integer
            ''' <summary>
            ''' 0 means the source row had no section.
            ''' </summary>
            Public Property CdSection As Integer
            Public Property NumOrdre As String
            Public Property NumeroBovin As IdentifiantBovin
            Public Property Categorie As String
            Public Property DtNaiss As Date
            Public Property Nom As String
            Public Property RaceSujet As String
            Public Property Mere As IdentifiantBovin
            Public Property NomMere As String
            Public Property RaceMere As String
            Public Property Pere As IdentifiantBovin
            Public Property NomPere As String
            Public Property RacePere As String
            Public Property NumChepDet As IdentifiantCheptel
            Public Property NomChepDet As String
            Public Property VilleChepDet As String
            Public Property Adr1ChepDet As String
            Public Property Adr2ChepDet As String
            Public Property CPostChepDet As String
            Public Property Sexe As Sexe
            ''' <summary>
            ''' Divided by ten when Move_Bovin fills the best control milk.
            ''' </summary>
            Public Property PrimipareMeilleurLait As Integer
            Public Property PrimipareDateCtl As Date
            Public Property PrimipareAvecLait As Boolean
            Public Property LactMereNumLact As Short
            Public Property LactMereDureeLact As Short
            Public Property LactMereLait305j As Integer
            ''' <summary>
            ''' The TB and TA values are divided by ten when moved, while the Lait305j totals are
            ''' copied unchanged.
            ''' </summary>
            Public Property LactMereTB305j As Short
            Public Property LactMereTA305j As Short
            Public Property LactSujetNumLact As Short
            Public Property LactSujetDureeLact As Short
            Public Property LactSujetLait305j As Integer
            Public Property LactSujetTB305j As Short
            Public Property LactSujetTA305j As Short
            ''' <summary>
            ''' Copied to NumeroLactationEnCours regardless of which performance block is chosen.
            ''' </summary>
            Public Property LactSujetNumLactEnCours As Short
            Public Property NomGrandPereMaternel As String
            Public Property DtDerniereIA As Date
            Public Property DtDernierVelage As Date

        End Class

#End Region

    End Class
End Namespace
