/*
 * ActorModel inherits ActId from ActorModelKey and adds descriptive and audit fields, so an
 * ActorModel can stand wherever an ActorModelKey is expected. The key class implements IModelKey
 * and the full model implements IModel.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Elevage.Bellemex.Models;

public class ActorModel : ActorModelKey, IModel
{
    public string? ActName { get; set; }
    public string? ActFstName { get; set; }
    public string? ActCode { get; set; }
    public string? ActFonction { get; set; }
    public string? ActMail { get; set; }
    public string? ActWinLogin { get; set; }
    public string? ActNomPrenom { get; set; }
    public string? ActCreId { get; set; }
    public DateTime ActCrDt { get; set; }
    public string? ActModId { get; set; }
    public DateTime ActUpDt { get; set; }
    public string? ActNumEmployee { get; set; }
    public string? ActLogin { get; set; }
}

public class ActorModelKey : IModelKey
{
    public string? ActId { get; set; }
}
