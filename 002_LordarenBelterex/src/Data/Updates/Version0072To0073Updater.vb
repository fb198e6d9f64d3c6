' Redefines the belterex.V_NUMRAT view and adds belterex.V_NUMRAT_ACTIFS, which reads from it. The
' constructor passes 72 and 73 to the base class, together with a new data worker and checker.
' FillSqlCommands enqueues four statements in dependency order. First it drops the dependent view,
' then the source view, then recreates the source and finally the dependent. V_NUMRAT joins farm
' addresses to their holders and to the current identification numbers; V_NUMRAT_ACTIFS keeps only
' the rows whose TDFin is empty.
Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Sealed, with no state of its own. Its whole effect is the statements queued in
    ''' FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0072To0073Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            ' The numbers 72 and 73 match the version pair in the class name.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 72, 73)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            'Mise à jour de la vue V_NUMRAT et création de la vue V_NUMRAT_ACTIFS
            Me.EnqueueDropView("belterex.V_NUMRAT_ACTIFS", True)
            ' V_NUMRAT_ACTIFS is dropped before V_NUMRAT because it selects from it. Both drops
            ' come before either CREATE, because CREATE VIEW fails if the name already exists.
            Me.EnqueueDropView("belterex.V_NUMRAT", True)
            ' The inner joins keep only ADR rows that have a DET holder and a TIERS entry in the
            ' INTER_SERVICES database, matched on holder number. Each LEFT JOIN pulls one current
            ' number, meaning DateFin is NULL. SIREN and AGRIN come from NUMDET by holder, and
            ' SIRET and AGRIT come from NUMEXP by Cheptel. A missing number leaves its column
            ' NULL. If several current numbers of one type exist, the row is repeated once for
            ' each.
            Me.EnqueueWithInfo("CREATE VIEW belterex.V_NUMRAT" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "  SELECT ch.Departement," & Environment.NewLine &
                               "         ch.CpCheptel," & Environment.NewLine &
                               "  " & vbTab & vbTab & " ch.Cheptel," & Environment.NewLine &
                               "         d.Pays AS CpDetenteur," & Environment.NewLine &
                               "         d.Detenteur AS NumDetenteur," & Environment.NewLine &
                               "         d.Civil," & Environment.NewLine &
                               "         d.Nom," & Environment.NewLine &
                               "         d.Adresse," & Environment.NewLine &
                               "         d.Adresse2," & Environment.NewLine &
                               "         d.CPostal," & Environment.NewLine &
                               "         d.Commune," & Environment.NewLine &
                               "         ti.CodeOctave," & Environment.NewLine &
                               "         ti.ExternalTableId," & Environment.NewLine &
                               "         siren.Numero AS NumSiren," & Environment.NewLine &
                               "         siret.Numero AS NumSiret," & Environment.NewLine &
                               "         agrin.Numero AS NumAgrin," & Environment.NewLine &
                               "         agrit.Numero AS NumAgrit," & Environment.NewLine &
                               "         ch.TDFin" & Environment.NewLine &
                               "  FROM belterex.ADR ch" & Environment.NewLine &
                               "  INNER JOIN belterex.DET d ON ch.Cheptel=d.Cheptel" & Environment.NewLine &
                               "  INNER JOIN INTER_SERVICES.dbo.TIERS ti ON d.Detenteur=ti.NumDetenteur" & Environment.NewLine &
                               "  LEFT JOIN (SELECT Detenteur, Numero" & Environment.NewLine &
                               "             FROM belterex.NUMDET" & Environment.NewLine &
                               "             WHERE ((DateFin IS NULL) AND (TypeNum='SIREN'))" & Environment.NewLine &
                               "            ) AS siren" & Environment.NewLine &
                               "  ON d.Detenteur=siren.Detenteur" & Environment.NewLine &
                               "  LEFT JOIN (SELECT Cheptel, Numero" & Environment.NewLine &
                               "             FROM belterex.NUMEXP" & Environment.NewLine &
                               "             WHERE ((DateFin IS NULL) AND (TypeNum='SIRET'))" & Environment.NewLine &
                               "            ) AS siret" & Environment.NewLine &
                               "  ON ch.Cheptel=siret.Cheptel" & Environment.NewLine &
                               "  LEFT JOIN (SELECT Detenteur, Numero" & Environment.NewLine &
                               "             FROM belterex.NUMDET" & Environment.NewLine &
                               "             WHERE ((DateFin IS NULL) AND (TypeNum='AGRIN'))" & Environment.NewLine &
                               "            ) AS agrin" & Environment.NewLine &
                               "  ON d.Detenteur=agrin.Detenteur" & Environment.NewLine &
                               "  LEFT JOIN (SELECT Cheptel, Numero" & Environment.NewLine &
                               "             FROM belterex.NUMEXP" & Environment.NewLine &
                               "             WHERE ((DateFin IS NULL) AND (TypeNum='AGRIT'))" & Environment.NewLine &
                               "            ) AS agrit" & Environment.NewLine &
                               "  ON ch.Cheptel=agrit.Cheptel;")
            ' Created after V_NUMRAT, which must exist before this view can reference it. It
            ' repeats the same twenty columns and keeps only the rows whose TDFin is NULL.
            Me.EnqueueWithInfo("CREATE VIEW belterex.V_NUMRAT_ACTIFS" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "  SELECT n.Departement," & Environment.NewLine &
                               "         n.CpCheptel," & Environment.NewLine &
                               "  " & vbTab & vbTab & " n.Cheptel," & Environment.NewLine &
                               "         n.CpDetenteur," & Environment.NewLine &
                               "         n.NumDetenteur," & Environment.NewLine &
                               "         n.Civil," & Environment.NewLine &
                               "         n.Nom," & Environment.NewLine &
                               "         n.Adresse," & Environment.NewLine &
                               "         n.Adresse2," & Environment.NewLine &
                               "         n.CPostal," & Environment.NewLine &
                               "         n.Commune," & Environment.NewLine &
                               "         n.CodeOctave," & Environment.NewLine &
                               "         n.ExternalTableId," & Environment.NewLine &
                               "         n.NumSiren," & Environment.NewLine &
                               "         n.NumSiret," & Environment.NewLine &
                               "         n.NumAgrin," & Environment.NewLine &
                               "         n.NumAgrit," & Environment.NewLine &
                               "         n.TDFin" & Environment.NewLine &
                               "  FROM belterex.V_NUMRAT n" & Environment.NewLine &
                               "  WHERE n.TDFin IS NULL;")
        End Sub

    End Class

End Namespace
