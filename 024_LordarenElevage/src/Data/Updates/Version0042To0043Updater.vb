' Reworks the authorisation tables in the progs schema for the step numbered 42 to 43. Right-type
' identifiers become varchar(50) and are keyed per application. Assigned rights reference that
' composite key, and profiles gain a description and a name that is unique per application. Stored
' procedures are altered or created to match. FillSqlCommands calls four private methods in a
' fixed order, and each passes SQL text to the base class through its Enqueue helpers.
' Maj_TypeDroit must come before Maj_DroitAffecte, because the foreign key it drops is only
' recreated later, against the rebuilt primary key.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
Friend NotInheritable Class Version0042To0043Updater
    Inherits BaseSqlServerUpdater

#Region " Constructors "

    Public Sub New()
        ' The same base-class wiring as the other updaters, with 42 and 43 as the step numbers.
        MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 42, 43)
    End Sub

#End Region

#Region " Base class overrides "

    Protected Overrides Sub FillSqlCommands()
        ' The order is required. Maj_TypeDroit removes AUTH_DROITAFFECTE_fk2 and rebuilds the
        ' primary key that key points to. Maj_DroitAffecte recreates fk2 against that key, so
        ' swapping the two calls would recreate the foreign key before the composite primary key
        ' exists.
        Maj_TypeDroit()
        Maj_DroitAffecte()
        Maj_Profils()
        Maj_User()
    End Sub

#End Region

#Region " Methods "

    Private Sub Maj_TypeDroit()
        ' SQL Server refuses to drop a primary key that a foreign key still references, so fk2 has
        ' to go before AUTH_TYPEDROITS_pk is dropped on the next line.
        EnqueueDropForeignKey("progs.AUTH_DROITAFFECTE", "AUTH_DROITAFFECTE_fk2")

        ' The primary key is removed so that its column IdTypeDroit can be altered; a column that
        ' takes part in a primary key cannot be changed while the key exists.
        EnqueueDropPrimaryKey("progs.AUTH_TYPEDROITS", "AUTH_TYPEDROITS_pk", False)
        ' Both columns are declared NOT NULL, and IdTypeDroit must be NOT NULL because it becomes
        ' part of the primary key recreated just below.
        Enqueue("ALTER TABLE progs.AUTH_TYPEDROITS ALTER COLUMN IdTypeDroit varchar(50) NOT NULL;")
        Enqueue("ALTER TABLE progs.AUTH_TYPEDROITS ALTER COLUMN Libelle varchar(100) NOT NULL;")
        ' The key now spans IdTypeDroit and CdApplication. The same right identifier can therefore
        ' exist once per application, and every lookup procedure below filters on both columns.
        EnqueueCreatePrimaryKey("progs.AUTH_TYPEDROITS", "AUTH_TYPEDROITS_pk", "IdTypeDroit, CdApplication", "INDEX")
        ' Rewrites the insert/update/delete dispatcher for the new column sizes. @MODE 'I'
        ' inserts, 'U' changes only Libelle for the pair (IdTypeDroit, CdApplication), and 'D'
        ' deletes that pair; any other mode runs nothing. Because update never touches the key
        ' columns, renaming a right means deleting it and inserting it again.
        EnqueueWithInfo("ALTER PROCEDURE progs.Action_AUTH_TYPEDROITS" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IdTypeDroit varchar(50)," & Environment.NewLine &
                        "       @CdApplication int," & Environment.NewLine &
                        "       @Libelle varchar(100)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='I')" & Environment.NewLine &
                        "       BEGIN" & Environment.NewLine &
                        "            INSERT INTO progs.AUTH_TYPEDROITS" & Environment.NewLine &
                        "                   (IdTypeDroit," & Environment.NewLine &
                        "                    CdApplication," & Environment.NewLine &
                        "                    Libelle)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@IdTypeDroit," & Environment.NewLine &
                        "                    @CdApplication," & Environment.NewLine &
                        "                    @Libelle);" & Environment.NewLine &
                        "        END" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE progs.AUTH_TYPEDROITS" & Environment.NewLine &
                        "            SET Libelle=@Libelle" & Environment.NewLine &
                        "            WHERE ((IdTypeDroit=@IdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM progs.AUTH_TYPEDROITS" & Environment.NewLine &
                        "            WHERE ((IdTypeDroit=@IdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
        ' Reads one right type by its composite key; @IdTypeDroit is widened to varchar(50) so
        ' longer identifiers are not cut short before the comparison.
        EnqueueWithInfo("ALTER PROCEDURE progs.sp_get_AUTH_TYPEDROITS" & Environment.NewLine &
                        "       @IdTypeDroit varchar(50)," & Environment.NewLine &
                        "       @CdApplication int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "  SELECT * FROM progs.AUTH_TYPEDROITS" & Environment.NewLine &
                        "  WHERE ((IdTypeDroit=@IdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine &
                        "END")
        ' Returns a row count for the composite key, so with the primary key in place the result
        ' can only be 0 or 1.
        EnqueueWithInfo("ALTER PROCEDURE progs.sp_getexists_AUTH_TYPEDROITS" & Environment.NewLine &
                        "       @IdTypeDroit varchar(50)," & Environment.NewLine &
                        "       @CdApplication int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT count(*)" & Environment.NewLine &
                        "     FROM progs.AUTH_TYPEDROITS" & Environment.NewLine &
                        "     WHERE ((IdTypeDroit=@IdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine &
                        "END")
        ' The right join keeps every right type of the application, and the IS NULL filter keeps
        ' only those with no assignment for the profile. Example: an application with types A, B
        ' and C, and a profile that has only A assigned, returns B and C. Both the subquery and
        ' the joined set filter on @CdApplication, so types of other applications never appear.
        EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_TYPEDROITS_DisponibleProfil" & Environment.NewLine &
                        vbTab & "@CdProfil int," & Environment.NewLine &
                        "    @CdApplication int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  SELECT TyDroit.*" & Environment.NewLine &
                        "  FROM (SELECT IdDroitAffecte, CdApplication, CdTypeDroit" & Environment.NewLine &
                        "        FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                        "        WHERE ((CdProfil=@CdProfil) AND (CdApplication=@CdApplication))" & Environment.NewLine &
                        "       ) AS Aff" & Environment.NewLine &
                        "  RIGHT JOIN (SELECT * FROM progs.AUTH_TYPEDROITS WHERE CdApplication=@CdApplication) AS TyDroit" & Environment.NewLine &
                        "  ON Aff.CdTypeDroit = TyDroit.IdTypeDroit" & Environment.NewLine &
                        "  WHERE Aff.IdDroitAffecte IS NULL;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
    End Sub

    ''' <summary>
    ''' Must run after Maj_TypeDroit, which removed fk2 and rebuilt the composite primary key this
    ''' method points fk2 at.
    ''' </summary>
    Private Sub Maj_DroitAffecte()
        ' CdTypeDroit is widened to the same varchar(50) as IdTypeDroit before fk2 is recreated,
        ' because SQL Server requires a foreign key column to match the type of the column it
        ' references. The column can be altered here only because fk2 is still dropped at this
        ' point.
        Enqueue("ALTER TABLE progs.AUTH_DROITAFFECTE ALTER COLUMN CdTypeDroit varchar(50) NOT NULL;")

        ' The profile key is dropped and recreated with the same columns and NO ACTION rules.
        ' Deleting a profile that still has assigned rights is therefore rejected, not cascaded.
        EnqueueDropForeignKey("progs.AUTH_DROITAFFECTE", "AUTH_DROITAFFECTE_fk")
        EnqueueCreateForeignKey("progs.AUTH_DROITAFFECTE", "AUTH_DROITAFFECTE_fk", "CdProfil", "progs.AUTH_PROFILS", "IdProfil", "NO ACTION", "NO ACTION")
        ' fk2 now pairs CdTypeDroit with CdApplication. An assigned right must name a right type
        ' of its own application, and such a type cannot be deleted while assignments use it.
        EnqueueCreateForeignKey("progs.AUTH_DROITAFFECTE", "AUTH_DROITAFFECTE_fk2", "CdTypeDroit, CdApplication", "progs.AUTH_TYPEDROITS", "IdTypeDroit, CdApplication", "NO ACTION", "NO ACTION")

        ' @IdDroitAffecte is an OUTPUT parameter. Mode 'I' fills it from SCOPE_IDENTITY with the
        ' new row's identity, while 'U' and 'D' read it to locate the row. 'U' rewrites every
        ' column, including profile, application and type, so a caller must pass all current
        ' values and not only the changed ones.
        EnqueueWithInfo("ALTER PROCEDURE progs.Action_AUTH_DROITAFFECTE" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IdDroitAffecte int OUTPUT," & Environment.NewLine &
                        "       @CdProfil int," & Environment.NewLine &
                        "       @CdApplication int," & Environment.NewLine &
                        "       @CdTypeDroit varchar(50)," & Environment.NewLine &
                        "       @Acces bit," & Environment.NewLine &
                        "       @Visualisation bit," & Environment.NewLine &
                        "       @Execution bit," & Environment.NewLine &
                        "       @Ajout bit," & Environment.NewLine &
                        "       @Modification bit," & Environment.NewLine &
                        "       @Suppression bit" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='I')" & Environment.NewLine &
                        "       BEGIN" & Environment.NewLine &
                        "            INSERT INTO progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                        "                   (CdProfil," & Environment.NewLine &
                        "                    CdApplication," & Environment.NewLine &
                        "                    CdTypeDroit," & Environment.NewLine &
                        "                    Acces," & Environment.NewLine &
                        "                    Visualisation," & Environment.NewLine &
                        "                    Execution," & Environment.NewLine &
                        "                    Ajout," & Environment.NewLine &
                        "                    Modification," & Environment.NewLine &
                        "                    Suppression)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@CdProfil," & Environment.NewLine &
                        "                    @CdApplication," & Environment.NewLine &
                        "                    @CdTypeDroit," & Environment.NewLine &
                        "                    @Acces," & Environment.NewLine &
                        "                    @Visualisation," & Environment.NewLine &
                        "                    @Execution," & Environment.NewLine &
                        "                    @Ajout," & Environment.NewLine &
                        "                    @Modification," & Environment.NewLine &
                        "                    @Suppression);" & Environment.NewLine &
                        "            SET @IdDroitAffecte = SCOPE_IDENTITY();" & Environment.NewLine &
                        "       END" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                        "            SET CdProfil=@CdProfil," & Environment.NewLine &
                        "                CdApplication=@CdApplication," & Environment.NewLine &
                        "                CdTypeDroit=@CdTypeDroit," & Environment.NewLine &
                        "                Acces=@Acces," & Environment.NewLine &
                        "                Visualisation=@Visualisation," & Environment.NewLine &
                        "                Execution=@Execution," & Environment.NewLine &
                        "                Ajout=@Ajout," & Environment.NewLine &
                        "                Modification=@Modification," & Environment.NewLine &
                        "                Suppression=@Suppression" & Environment.NewLine &
                        "            WHERE IdDroitAffecte=@IdDroitAffecte;" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                        "            WHERE IdDroitAffecte=@IdDroitAffecte;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
        ' Lists the assignments of one right type within one application; the parameter follows
        ' the widened column.
        EnqueueWithInfo("ALTER PROCEDURE progs.sp_getcol_AUTH_DROITAFFECTE_TypeDroit" & Environment.NewLine &
                        "       @CdTypeDroit varchar(50)," & Environment.NewLine &
                        "       @CdApplication int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "  SELECT * FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                        "  WHERE ((CdApplication=@CdApplication) AND (CdTypeDroit=@CdTypeDroit));" & Environment.NewLine &
                        "END")
        ' Counts assignments that still use a right type. A nonzero count means deleting that type
        ' would be rejected by fk2.
        EnqueueWithInfo("ALTER PROCEDURE progs.sp_getused_AUTH_TYPEDROITS" & Environment.NewLine &
                        "       @CdTypeDroit varchar(50)," & Environment.NewLine &
                        "       @CdApplication int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT count(*)" & Environment.NewLine &
                        "     FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                        "     WHERE ((CdTypeDroit=@CdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine &
                        "END")
    End Sub

    ''' <summary>
    ''' Profiles get an optional description and a name that is unique per application instead of by
    ''' the previous constraint.
    ''' </summary>
    Private Sub Maj_Profils()
        ' The new column is varchar(255), which matches the @Description parameter of
        ' Action_AUTH_PROFILS below.
        EnqueueCreateColumn("progs", "AUTH_PROFILS", "Description", "varchar(255)", False)
        Enqueue("ALTER TABLE progs.AUTH_PROFILS ALTER COLUMN NomProfil varchar(50) NOT NULL;")
        ' The old constraint is removed first because the unique index created next reuses the
        ' name AUTH_PROFILS_uq, and SQL Server needs that name free.
        Enqueue("ALTER TABLE progs.AUTH_PROFILS DROP CONSTRAINT AUTH_PROFILS_uq;")
        ' The uniqueness now covers CdApplication with NomProfil, so two applications may each
        ' have a profile of the same name.
        EnqueueCreateUniqueIndex("progs.AUTH_PROFILS", "AUTH_PROFILS_uq", "CdApplication, NomProfil", "INDEX")
        ' Same dispatcher pattern as the right-assignment procedure. 'I' returns the new IdProfil
        ' through the OUTPUT parameter, 'U' rewrites application, name and description, and 'D'
        ' deletes by IdProfil. An insert or rename that repeats a name within an application is
        ' rejected by the unique index.
        EnqueueWithInfo("ALTER PROCEDURE progs.Action_AUTH_PROFILS" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IdProfil int OUTPUT," & Environment.NewLine &
                        "       @CdApplication int," & Environment.NewLine &
                        "       @NomProfil varchar(50)," & Environment.NewLine &
                        "       @Description varchar(255)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='I')" & Environment.NewLine &
                        "       BEGIN" & Environment.NewLine &
                        "            INSERT INTO progs.AUTH_PROFILS" & Environment.NewLine &
                        "                   (CdApplication," & Environment.NewLine &
                        "                    NomProfil," & Environment.NewLine &
                        "                    Description)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@CdApplication," & Environment.NewLine &
                        "                    @NomProfil," & Environment.NewLine &
                        "                    @Description);" & Environment.NewLine &
                        "            SET @IdProfil = SCOPE_IDENTITY();" & Environment.NewLine &
                        "       END" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE progs.AUTH_PROFILS" & Environment.NewLine &
                        "            SET CdApplication=@CdApplication," & Environment.NewLine &
                        "                NomProfil=@NomProfil," & Environment.NewLine &
                        "                Description=@Description" & Environment.NewLine &
                        "            WHERE IdProfil=@IdProfil;" & Environment.NewLine &
                        Environment.NewLine &
                        "       IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM progs.AUTH_PROFILS" & Environment.NewLine &
                        "            WHERE IdProfil=@IdProfil;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
        ' Counts profiles of the application that have the given name but a different IdProfil, so
        ' a profile being edited is not counted against itself. Example: renaming profile 7 to a
        ' name held only by profile 7 returns 0, while a name held by profile 9 returns 1. For a
        ' new profile, an id that matches no row counts every profile with that name.
        EnqueueWithInfo("CREATE PROCEDURE progs.sp_getexists_AUTH_PROFIL" & Environment.NewLine &
                        "       @IdProfil int," & Environment.NewLine &
                        "       @CdApplication int," & Environment.NewLine &
                        "       @NomProfil varchar(50)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT COUNT(*)" & Environment.NewLine &
                        "     FROM progs.AUTH_PROFILS" & Environment.NewLine &
                        "     WHERE ((CdApplication=@CdApplication) AND (NomProfil=@NomProfil)" & Environment.NewLine &
                        "            AND" & Environment.NewLine &
                        "            (IdProfil<>@IdProfil));" & Environment.NewLine &
                        "END")
        ' Returns every profile linked to the user through AUTH_USERPROFILS, across all
        ' applications.
        EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_PROFILS_User" & Environment.NewLine &
                        vbTab & "@CdUser int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  SELECT p.*" & Environment.NewLine &
                        "  FROM progs.AUTH_PROFILS p" & Environment.NewLine &
                        "  INNER JOIN progs.AUTH_USERPROFILS up" & Environment.NewLine &
                        "  ON p.IdProfil=up.CdProfil" & Environment.NewLine &
                        "  WHERE up.CdUser=@CdUser;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
        ' Same join as the previous procedure, narrowed to the profiles of one application.
        EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_PROFILS_UserApplication" & Environment.NewLine &
                        vbTab & "@CdUser int," & Environment.NewLine &
                        "    @CdApplication int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  SELECT p.*" & Environment.NewLine &
                        "  FROM progs.AUTH_PROFILS p" & Environment.NewLine &
                        "  INNER JOIN progs.AUTH_USERPROFILS up" & Environment.NewLine &
                        "  ON p.IdProfil=up.CdProfil" & Environment.NewLine &
                        "  WHERE ((up.CdUser=@CdUser) AND (p.CdApplication=@CdApplication));" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
        ' The old per-application listing is dropped and re-created under the name
        ' sp_getcol_AUTH_PROFILS_Application. Callers that use the old name stop working after
        ' this step.
        EnqueueDropProcedure("progs.sp_getcol_AUTH_PROFILS_CdApplication", False)
        EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_PROFILS_Application" & Environment.NewLine &
                        "       @CdApplication int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "  SELECT * FROM progs.AUTH_PROFILS" & Environment.NewLine &
                        "  WHERE CdApplication=@CdApplication;" & Environment.NewLine &
                        "END")
        ' This is an anti-join like the right-type one: all profiles that have no AUTH_USERPROFILS
        ' row for the user. It has no application filter, so it covers profiles of every
        ' application.
        EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_PROFILS_DisponibleUser" & Environment.NewLine &
                        vbTab & "@CdUser int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  SELECT p.*" & Environment.NewLine &
                        "  FROM (SELECT IdUserProfil, CdProfil" & Environment.NewLine &
                        "        FROM progs.AUTH_USERPROFILS" & Environment.NewLine &
                        "        WHERE CdUser=@CdUser" & Environment.NewLine &
                        "       ) AS Aff" & Environment.NewLine &
                        "  RIGHT JOIN progs.AUTH_PROFILS p" & Environment.NewLine &
                        "  ON Aff.CdProfil = p.IdProfil" & Environment.NewLine &
                        "  WHERE Aff.IdUserProfil IS NULL;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
    End Sub

    ''' <summary>
    ''' Adds user listings keyed on profiles, to pair with the profile listings keyed on users.
    ''' </summary>
    Private Sub Maj_User()
        ' Lists every user sorted by Nom.
        EnqueueWithInfo("ALTER PROCEDURE progs.sp_getcol_AUTH_USERS_All" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "  SELECT *" & Environment.NewLine &
                        "  FROM progs.AUTH_USERS" & Environment.NewLine &
                        "  ORDER BY Nom;" & Environment.NewLine &
                        "END")
        ' Lists the users attached to one profile, sorted by Nom.
        EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_USERS_Profil" & Environment.NewLine &
                        vbTab & "@CdProfil int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  SELECT u.*" & Environment.NewLine &
                        "  FROM progs.AUTH_USERS u" & Environment.NewLine &
                        "  INNER JOIN progs.AUTH_USERPROFILS p" & Environment.NewLine &
                        "  ON u.IdUser=p.CdUser" & Environment.NewLine &
                        "  WHERE p.CdProfil=@CdProfil" & Environment.NewLine &
                        "  ORDER BY u.Nom ASC;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
        ' The right join with the IS NULL filter returns the users not yet attached to the
        ' profile. Example: with users A, B and C and only B attached, it returns A and C, sorted
        ' by Nom.
        EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_USERS_DisponibleProfil" & Environment.NewLine &
                        vbTab & "@CdProfil int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  SELECT u.*" & Environment.NewLine &
                        "  FROM (SELECT IdUserProfil, CdUser" & Environment.NewLine &
                        "        FROM progs.AUTH_USERPROFILS" & Environment.NewLine &
                        "        WHERE CdProfil=@CdProfil" & Environment.NewLine &
                        "       ) AS Aff" & Environment.NewLine &
                        "  RIGHT JOIN progs.AUTH_USERS u" & Environment.NewLine &
                        "  ON Aff.CdUser = u.IdUser" & Environment.NewLine &
                        "  WHERE Aff.IdUserProfil IS NULL" & Environment.NewLine &
                        "  ORDER BY u.Nom ASC;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
    End Sub

#End Region

End Class
End Namespace
