/*
 * Holds one wide record of mostly string fields, plus integer fields and one decimal field, as
 * mutable auto-properties with no constructor, validation or behaviour. It shares property names
 * such as CdComptabilite, COETAB, NATIER and COTIER with RibEntity, and COPOST, VITIER, PATIER,
 * TELEPH, TELECO and TIMAIL with TiersExterneMuseEntity. No matching between these entities is
 * expressed in this class.
 */
namespace Lordaren.Elevage.Muse.DBEntities
{
    public sealed class TiersMuseEntity
    {
        public string CdComptabilite { get; set; }
        public string COETAB { get; set; }
        public string NATIER { get; set; }
        public string COTIER { get; set; }
        public string TYTIE1 { get; set; }
        public string TIREGR { get; set; }
        public string RASOCI { get; set; }
        public string MODIRE { get; set; }
        public string EXRETE { get; set; }
        /// <summary>
        /// ADTIE1 to ADTIE5 are five separate strings rather than a collection, so each must be
        /// read or set by name.
        /// </summary>
        public string ADTIE1 { get; set; }
        public string ADTIE2 { get; set; }
        public string ADTIE3 { get; set; }
        public string ADTIE4 { get; set; }
        public string ADTIE5 { get; set; }
        public string COPOST { get; set; }
        public string VITIER { get; set; }
        public string PATIER { get; set; }
        public string TELEPH { get; set; }
        public string TELECO { get; set; }
        public string TELEXT { get; set; }
        public string NUSIRN { get; set; }
        public string NUSIRT { get; set; }
        public string UNINSE { get; set; }
        /// <summary>
        /// ADPAT1 to ADPAT5 follow the same five-string pattern as ADTIE1 to ADTIE5.
        /// </summary>
        public string ADPAT1 { get; set; }
        public string ADPAT2 { get; set; }
        public string ADPAT3 { get; set; }
        public string ADPAT4 { get; set; }
        public string ADPAT5 { get; set; }
        public string COPOPA { get; set; }
        public string VIPAIE { get; set; }
        public string TYTIE2 { get; set; }
        public string COCODE { get; set; }
        public string COREGU { get; set; }
        public string COREG1 { get; set; }
        /// <summary>
        /// LIUTIL and DEUTIL are plain int values; an unset one reads as 0, not null.
        /// </summary>
        public int LIUTIL { get; set; }
        public int DEUTIL { get; set; }
        public string TERELA { get; set; }
        public string EDRELE { get; set; }
        public string REGTVA { get; set; }
        public string VALZU1 { get; set; }
        public string VALZU2 { get; set; }
        public string VALZU3 { get; set; }
        public int DADERE { get; set; }
        public int DAPRRE { get; set; }
        public string COCLIE { get; set; }
        public string COCORV { get; set; }
        public string COCORE { get; set; }
        public string COCODR { get; set; }
        public string COCORC { get; set; }
        public string FASTCL { get; set; }
        public string FATACL { get; set; }
        /// <summary>
        /// TARECL is the only decimal in this class and defaults to 0 when not set.
        /// </summary>
        public decimal TARECL { get; set; }
        public string FACTTC { get; set; }
        public string FAMTVA { get; set; }
        public string CLINEX { get; set; }
        public string INTERL { get; set; }
        public int NORRIB { get; set; }
        public int DENURI { get; set; }
        public int NURIDE { get; set; }
        public string DEEDFA { get; set; }
        public string RASOLO { get; set; }
        public string NUTVIN { get; set; }
        public string NUMNIR { get; set; }
        public string TIHOUE { get; set; }
        public string TINOCO { get; set; }
        /// <summary>
        /// DACREA and HECREA are plain int values with no range check, so any value an int holds is
        /// accepted.
        /// </summary>
        public int DACREA { get; set; }
        public int HECREA { get; set; }
        public string ANCOTI { get; set; }
        public string TIMAIL { get; set; }
        public string FADSCD { get; set; }
        public string PAENLI { get; set; }
    }
}
