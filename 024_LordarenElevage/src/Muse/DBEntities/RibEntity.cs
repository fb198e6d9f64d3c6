/*
 * Holds one record of string and integer values as mutable auto-properties, with no constructor,
 * validation or behaviour, so whatever populates an instance decides every value. Unset strings
 * stay null and unset integers stay 0, so a consumer cannot tell an unset integer from a stored
 * zero.
 */
namespace Lordaren.Elevage.Muse.DBEntities
{
    public sealed class RibEntity
    {
        public string CdComptabilite { get; set; }
        /// <summary>
        /// COETAB, NATIER and COTIER also appear on TiersMuseEntity with the same string type.
        /// </summary>
        public string COETAB { get; set; }
        public string NATIER { get; set; }
        public string COTIER { get; set; }
        public int NUMRIB { get; set; }
        public string STARIB { get; set; }
        public string COUTIL { get; set; }
        public string MOPAIE { get; set; }
        public int DEPAIE { get; set; }
        public int JOPAIE { get; set; }
        public string COBANQ { get; set; }
        public string COGUIC { get; set; }
        public string LIBANQ { get; set; }
        public string NUCOMP { get; set; }
        public string CLERIB { get; set; }
        public string INCOMP { get; set; }
        public string COMMEN { get; set; }
        public string ZOCOCH { get; set; }
        public int DADEVA { get; set; }
        public int DAFIVA { get; set; }
        public string NUIBAN { get; set; }
        public string NUMBIC { get; set; }
        public string NUMAND { get; set; }
        public int DADEUT { get; set; }
        public string TYDEPR { get; set; }
        public string COTYMA { get; set; }
    }
}
