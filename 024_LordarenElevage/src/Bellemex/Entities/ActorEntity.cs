/*
 * Holds one actor record as flat string and date properties, with its ActId identifier inherited
 * from ActorEntityKey so the key can be handled apart from the data.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class ActorEntity : ActorEntityKey, IEntity
{
    /// <summary>
    /// The null! initializers only quiet nullable warnings; nothing here keeps these strings
    /// non-null at runtime.
    /// </summary>
    public string ActName { get; set; } = null!;
    public string ActFstName { get; set; } = null!;
    public string ActCode { get; set; } = null!;
    public string ActFonction { get; set; } = null!;
    public string ActMail { get; set; } = null!;
    public string ActWinLogin { get; set; } = null!;
    public string ActNomPrenom { get; set; } = null!;
    public string ActCreId { get; set; } = null!;
    public DateTime ActCrDt { get; set; }
    public string ActModId { get; set; } = null!;
    public DateTime ActUpDt { get; set; }
    public string ActNumEmployee { get; set; } = null!;
    public string ActLogin { get; set; } = null!;
}
