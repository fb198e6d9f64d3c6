Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
''' <summary>
''' Upgrades from 43 to 44 by rebuilding the cattle data view with section and category labels.
''' </summary>
Friend NotInheritable Class Version0043To0044Updater
    Inherits BaseSqlServerUpdater

#Region " Constructors "

    ''' <summary>
    ''' Takes no arguments, so everything the base class needs is fixed here; each call builds a
    ''' fresh worker through EdeDataWorker.NewInstance and a new EdeDataChecker for this updater.
    ''' </summary>
    Public Sub New()
        ' Hands the base class the worker and checker together with 43 and 44, the version this
        ' step starts from and the one it produces; the statements queued in FillSqlCommands are
        ' what carry the schema from one to the other.
        MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 43, 44)
    End Sub

#End Region

#Region " Base class overrides "

    ''' <summary>
    ''' Queues the two statements in the order they must run: the drop goes first, so the CREATE
    ''' VIEW after it meets no object of the same name. Only the view is rebuilt and no base table
    ''' is altered. The section number is aliased SectionNumOrdre because a view cannot expose two
    ''' columns both named NumOrdre. The MAELCA condition sits inside the derived table, so it only
    ''' narrows which reference rows can match; a bovine whose Categorie has no MAELCA entry still
    ''' appears, with LibCategorie null.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' CREATE VIEW fails if the view already exists, so the old definition is removed first.
        EnqueueDropView("ede.V_MANELEV_BOVIN_DONNEES", True)

        ' SCHEMABINDING requires the two-part names and explicit column list used here. While this
        ' view exists, it also blocks changes to the referenced columns of MANELV_BOVINS,
        ' MANELV_SECTION and REF_DIVERS. Both LEFT joins keep every bovine and give null labels
        ' when nothing matches. Several MAELCA rows with the same ValRef would duplicate a bovine.
        EnqueueWithInfo("CREATE VIEW ede.V_MANELEV_BOVIN_DONNEES" & Environment.NewLine &
                        "WITH SCHEMABINDING" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "SELECT bo.IDBovin," & Environment.NewLine &
                        "    bo.CdEvenement," & Environment.NewLine &
                        "    bo.CdSection," & Environment.NewLine &
                        "    bo.NumOrdre," & Environment.NewLine &
                        "    bo.CpBovin," & Environment.NewLine &
                        "    bo.Bovin," & Environment.NewLine &
                        "    bo.Categorie," & Environment.NewLine &
                        "    bo.Sexe," & Environment.NewLine &
                        "    bo.DtNaiss," & Environment.NewLine &
                        "    bo.Nom," & Environment.NewLine &
                        "    bo.RaceSujet," & Environment.NewLine &
                        "    bo.CpMere," & Environment.NewLine &
                        "    bo.NumMere," & Environment.NewLine &
                        "    bo.NomMere," & Environment.NewLine &
                        "    bo.RaceMere," & Environment.NewLine &
                        "    bo.CpPere," & Environment.NewLine &
                        "    bo.NumPere," & Environment.NewLine &
                        "    bo.NomPere," & Environment.NewLine &
                        "    bo.RacePere," & Environment.NewLine &
                        "    bo.NomGrandPereMaternel," & Environment.NewLine &
                        "    bo.AgeMois," & Environment.NewLine &
                        "    bo.CpChepDet," & Environment.NewLine &
                        "    bo.NumChepDet," & Environment.NewLine &
                        "    bo.NomChepDet," & Environment.NewLine &
                        "    bo.Adr1ChepDet," & Environment.NewLine &
                        "    bo.Adr2ChepDet," & Environment.NewLine &
                        "    bo.CPostChepDet," & Environment.NewLine &
                        "    bo.VilleChepDet," & Environment.NewLine &
                        "    bo.DtDerniereIA," & Environment.NewLine &
                        "    bo.DtDernierVelage," & Environment.NewLine &
                        "    bo.NumLactEnCours," & Environment.NewLine &
                        "    bo.TypePerfLait," & Environment.NewLine &
                        "    bo.PerfLaitNumLact," & Environment.NewLine &
                        "    bo.PerfLaitDureeLact," & Environment.NewLine &
                        "    bo.PerfLaitProd305j," & Environment.NewLine &
                        "    bo.PerfLaitTB305j," & Environment.NewLine &
                        "    bo.PerfLaitTA305j," & Environment.NewLine &
                        "    bo.PerfLaitDtControle," & Environment.NewLine &
                        "    sct.NumOrdre AS SectionNumOrdre," & Environment.NewLine &
                        "    sct.Description AS SectionDescription," & Environment.NewLine &
                        "    RefCategorie.LibRef AS LibCategorie" & Environment.NewLine &
                        "FROM ede.MANELV_BOVINS bo" & Environment.NewLine &
                        "    LEFT OUTER JOIN ede.MANELV_SECTION sct" & Environment.NewLine &
                        "    ON bo.CdSection = sct.IDSection" & Environment.NewLine &
                        "    LEFT OUTER JOIN (SELECT ValRef, LibRef" & Environment.NewLine &
                        "                     FROM ref.REF_DIVERS" & Environment.NewLine &
                        "                     WHERE (CodeRef = 'MAELCA')) AS RefCategorie" & Environment.NewLine &
                        "    ON bo.Categorie = RefCategorie.ValRef;")
    End Sub

#End Region

End Class
End Namespace
