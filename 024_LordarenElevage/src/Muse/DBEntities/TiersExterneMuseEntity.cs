/*
 * Holds one record of string fields plus a single integer, DADESA, as mutable auto-properties with
 * no logic; unset strings are null and DADESA defaults to 0.
 */
namespace Lordaren.Elevage.Muse.DBEntities
{
    public sealed class TiersExterneMuseEntity
    {
        public string CdComptabilite { get; set; }
        public string IDTIGR { get; set; }
        public string RASOCI { get; set; }
        /// <summary>
        /// Unlike TiersMuseEntity, which uses ADTIE1 to ADTIE5, this class names its five
        /// address-position strings ADRES1 to ADRES5.
        /// </summary>
        public string ADRES1 { get; set; }
        public string ADRES2 { get; set; }
        public string ADRES3 { get; set; }
        public string ADRES4 { get; set; }
        public string ADRES5 { get; set; }
        public string COPOST { get; set; }
        public string VITIER { get; set; }
        public string PATIER { get; set; }
        public string TELEPH { get; set; }
        public string TELECO { get; set; }
        public string NUSIRE { get; set; }
        public string NUMNIC { get; set; }
        public string NUMNAF { get; set; }
        public string NTVINT { get; set; }
        public int DADESA { get; set; }
        public string NUDETE { get; set; }
        public string TIMAIL { get; set; }
    }
}
