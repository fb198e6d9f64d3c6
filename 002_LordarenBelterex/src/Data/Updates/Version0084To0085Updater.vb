' Updates the Belterex database views by queuing four SQL statements for the SQL Server updater
' base class to run. The statements rework the active pig breeder view and the active OC breeder
' view, and rebuild the latest-census view that is built on the OC view. The queue order matters.
' The census view is schema bound to V_ELEVEURS_OC_ACTIFS, and SQL Server refuses to alter a view
' that a schema-bound view references. So the census view is dropped first, the view under it is
' altered, and then the census view is created again.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
''' <summary>
''' Sealed updater whose only behaviour beyond its base class is the list of statements it fills in.
''' Being Friend, it can only be created from within this assembly.
''' </summary>
Friend NotInheritable Class Version0084To0085Updater
  Inherits BaseSqlServerUpdater

#Region "Constructors"

  ''' <summary>
  ''' Each instance gets its own data worker from BelterexDataWorker.NewInstance and its own new
  ''' BelterexDataChecker. It hands both to the base constructor together with the numbers 84 and
  ''' 85.
  ''' </summary>
  Public Sub New()
    MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 84, 85)
  End Sub

#End Region

#Region "Methods"

  ''' <summary>
  ''' Fills the base class's command queue in run order; nothing here executes SQL directly. In the
  ''' pig view, each open pig entity of a breeder yields its own row. A breeder with TDDebPrPorcin
  ''' set and two open 'P' entities without TDFinRa appears twice. A breeder whose TDDebPrPorcin is
  ''' NULL never appears, whatever its entities.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()
    ' WITH SCHEMABINDING requires every referenced object to carry its schema prefix, so keep the
    ' "belterex." names. The LEFT OUTER JOIN keeps breeders that have no open pig entity, with the
    ' entity columns left NULL. Those rows pass the TDFinRa test because the joined value is NULL.
    ' Rows whose joined entity has a TDFinRa are removed.
    EnqueueWithInfo("ALTER VIEW belterex.V_ELEVEURS_PORCINS_ACTIFS" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "SELECT el.Departement," & Environment.NewLine &
                    "       el.CpCheptel," & Environment.NewLine &
                    "       el.Cheptel," & Environment.NewLine &
                    "       el.TDDebPrPorcin," & Environment.NewLine &
                    "       el.Productions," & Environment.NewLine &
                    "       EntitePorcActives.Espece," & Environment.NewLine &
                    "       EntitePorcActives.TDDebPr," & Environment.NewLine &
                    "       EntitePorcActives.TDFinPr," & Environment.NewLine &
                    "       EntitePorcActives.CpEntite," & Environment.NewLine &
                    "       EntitePorcActives.Entite," & Environment.NewLine &
                    "       EntitePorcActives.TDDebRa," & Environment.NewLine &
                    "       EntitePorcActives.TDFinRa," & Environment.NewLine &
                    "       EntitePorcActives.NomEntite," & Environment.NewLine &
                    "       EntitePorcActives.Capacite," & Environment.NewLine &
                    "       EntitePorcActives.Adresse1," & Environment.NewLine &
                    "       EntitePorcActives.Adresse2," & Environment.NewLine &
                    "       EntitePorcActives.CPostal," & Environment.NewLine &
                    "       EntitePorcActives.Commune," & Environment.NewLine &
                    "       EntitePorcActives.NomCommune," & Environment.NewLine &
                    "       EntitePorcActives.EspeceElem," & Environment.NewLine &
                    "       EntitePorcActives.TDDebPrd," & Environment.NewLine &
                    "       EntitePorcActives.TDFinPrd," & Environment.NewLine &
                    "       EntitePorcActives.CodeFil," & Environment.NewLine &
                    "       EntitePorcActives.ModeElv" & Environment.NewLine &
                    "FROM belterex.V_ELEVEURS_ACTIF el" & Environment.NewLine &
                    "LEFT OUTER JOIN" & Environment.NewLine &
                    "     (SELECT CpCheptel," & Environment.NewLine &
                    "             Cheptel," & Environment.NewLine &
                    "             Espece," & Environment.NewLine &
                    "             TDDebPr," & Environment.NewLine &
                    "             TDFinPr," & Environment.NewLine &
                    "             CpEntite," & Environment.NewLine &
                    "             Entite," & Environment.NewLine &
                    "             TDDebRa," & Environment.NewLine &
                    "             TDFinRa," & Environment.NewLine &
                    "             NomEntite," & Environment.NewLine &
                    "             Capacite," & Environment.NewLine &
                    "             Adresse1," & Environment.NewLine &
                    "             Adresse2," & Environment.NewLine &
                    "             CPostal," & Environment.NewLine &
                    "             Commune," & Environment.NewLine &
                    "             NomCommune," & Environment.NewLine &
                    "             EspeceElem," & Environment.NewLine &
                    "             TDDebPrd," & Environment.NewLine &
                    "             TDFinPrd," & Environment.NewLine &
                    "             CodeFil," & Environment.NewLine &
                    "             ModeElv" & Environment.NewLine &
                    "      FROM belterex.V_ENTITE_GLOBAL" & Environment.NewLine &
                    "      WHERE (Espece = 'P') AND (TDFinPr IS NULL)" & Environment.NewLine &
                    "     ) AS EntitePorcActives" & Environment.NewLine &
                    "ON el.Cheptel = EntitePorcActives.Cheptel AND el.CpCheptel = EntitePorcActives.CpCheptel" & Environment.NewLine &
                    "WHERE ((el.TDDebPrPorcin IS NOT NULL) AND (EntitePorcActives.TDFinRa IS NULL));")

    ' Must come before the ALTER of V_ELEVEURS_OC_ACTIFS. The census view is schema bound to it,
    ' and SQL Server would reject that ALTER while the binding exists. The view is created again
    ' at the end of this method, so between these statements it does not exist.
    EnqueueDropView("belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT", True)

    ' Keeps every active breeder with either TDDebPrOvin or TDDebPrCaprin set, so a breeder with
    ' only one of the two still qualifies. It then attaches IND rows with no TDFinAff, matched on
    ' both CpCheptel and Cheptel. A breeder with no open IND row keeps one row with the IND
    ' columns NULL. A breeder with two open IND rows yields two rows, which the census view below
    ' carries through unchanged.
    EnqueueWithInfo("ALTER VIEW belterex.V_ELEVEURS_OC_ACTIFS" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "SELECT ProdOC.Departement," & Environment.NewLine &
                    "       ProdOC.CpCheptel," & Environment.NewLine &
                    "       ProdOC.Cheptel," & Environment.NewLine &
                    "       ProdOC.TDDebPrOvin," & Environment.NewLine &
                    "       ProdOC.TDDebPrCaprin," & Environment.NewLine &
                    "       ProdOC.Productions," & Environment.NewLine &
                    "       IndMarqOC.CpIndic," & Environment.NewLine &
                    "       IndMarqOC.Indic," & Environment.NewLine &
                    "       IndMarqOC.TDDebAff," & Environment.NewLine &
                    "       IndMarqOC.TDFinAff" & Environment.NewLine &
                    "FROM (SELECT CpCheptel," & Environment.NewLine &
                    "             Cheptel," & Environment.NewLine &
                    "             TDDebPrOvin," & Environment.NewLine &
                    "             TDDebPrCaprin," & Environment.NewLine &
                    "             Productions," & Environment.NewLine &
                    "             Departement" & Environment.NewLine &
                    "      FROM  belterex.V_ELEVEURS_ACTIF" & Environment.NewLine &
                    "      WHERE (TDDebPrOvin IS NOT NULL)" & Environment.NewLine &
                    "         OR (TDDebPrCaprin IS NOT NULL)" & Environment.NewLine &
                    "     ) AS ProdOC" & Environment.NewLine &
                    "LEFT OUTER JOIN" & Environment.NewLine &
                    "     (SELECT CpCheptel," & Environment.NewLine &
                    "             Cheptel," & Environment.NewLine &
                    "             CpIndic," & Environment.NewLine &
                    "             Indic," & Environment.NewLine &
                    "             TDDebAff," & Environment.NewLine &
                    "             TDFinAff" & Environment.NewLine &
                    "      FROM belterex.IND" & Environment.NewLine &
                    "      WHERE (TDFinAff IS NULL)" & Environment.NewLine &
                    "     ) AS IndMarqOC" & Environment.NewLine &
                    "ON ProdOC.CpCheptel = IndMarqOC.CpCheptel AND ProdOC.Cheptel = IndMarqOC.Cheptel;")

    ' Recreates the view dropped above, now bound to the altered V_ELEVEURS_OC_ACTIFS, so it must
    ' run after that ALTER. TOP(100000) is what lets SQL Server accept the ORDER BY inside a view
    ' definition, and rows past that count are cut off. V_MAX_RECENSEMENT_OC is joined on Cheptel
    ' alone. V_RECENSEMENT_OC is joined only where its Annee equals mr.MaxAnnee for the same
    ' Cheptel. When mr has no match, MaxAnnee is NULL and the equality is never true. The rec
    ' columns then come back NULL while the breeder row stays.
    EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    Environment.NewLine &
                    "  SELECT TOP(100000)" & Environment.NewLine &
                    "         el.Departement," & Environment.NewLine &
                    "         el.CpCheptel," & Environment.NewLine &
                    "         el.Cheptel," & Environment.NewLine &
                    "         el.TDDebPrOvin," & Environment.NewLine &
                    "         el.TDDebPrCaprin," & Environment.NewLine &
                    "         el.Productions," & Environment.NewLine &
                    "         el.CpIndic," & Environment.NewLine &
                    "         el.Indic," & Environment.NewLine &
                    "         el.TDDebAff," & Environment.NewLine &
                    "         el.TDFinAff," & Environment.NewLine &
                    "         rec.Annee," & Environment.NewLine &
                    "         rec.ModeNotif," & Environment.NewLine &
                    "         rec.OvinsLaitAnneePassee," & Environment.NewLine &
                    "         rec.OvinsViandeAnneePassee," & Environment.NewLine &
                    "         rec.OvinsAnneePasse," & Environment.NewLine &
                    "         rec.OvinsLaitReproducteurs," & Environment.NewLine &
                    "         rec.OvinsViandeReproducteurs," & Environment.NewLine &
                    "         rec.OvinsReproducteurs," & Environment.NewLine &
                    "         rec.OvinsEngraissesAnneePassee," & Environment.NewLine &
                    "         rec.CaprinsLaitAnneePassee," & Environment.NewLine &
                    "         rec.CaprinsViandeAnneePassee," & Environment.NewLine &
                    "         rec.CaprinsAnneePasse," & Environment.NewLine &
                    "         rec.CaprinsLaitReproducteurs," & Environment.NewLine &
                    "         rec.CaprinsViandeReproducteurs," & Environment.NewLine &
                    "         rec.CaprinsReproducteurs," & Environment.NewLine &
                    "         rec.CaprinsEngraissesAnneePassee" & Environment.NewLine &
                    "   FROM (belterex.V_ELEVEURS_OC_ACTIFS el" & Environment.NewLine &
                    "   LEFT JOIN belterex.V_MAX_RECENSEMENT_OC mr" & Environment.NewLine &
                    "   ON el.Cheptel = mr.Cheptel)" & Environment.NewLine &
                    "   LEFT JOIN belterex.V_RECENSEMENT_OC rec" & Environment.NewLine &
                    "   ON (mr.MaxAnnee = rec.Annee AND mr.Cheptel = rec.Cheptel)" & Environment.NewLine &
                    "   ORDER BY el.Cheptel ASC;")
  End Sub

#End Region

End Class
End Namespace
