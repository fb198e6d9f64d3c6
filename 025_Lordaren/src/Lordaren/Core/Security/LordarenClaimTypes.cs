/*
 * Names the claim identifiers the application reads and writes.
 */
using GallaTor.Security;

namespace Lordaren.Core.Security;

public static class LordarenClaimTypes
{
    /// <summary>
    /// Each expression-bodied getter builds a new ClaimId on every access instead of returning one
    /// shared instance.
    /// </summary>
    public static ClaimId IdApplication => new ClaimId("IdApplication");

    public static ClaimId Login => new ClaimId("Login");

    public static ClaimId IdUser => new ClaimId("IdUser");

    public static ClaimId NomPrenom => new ClaimId("NomPrenom");

    public static ClaimId Courriel => new ClaimId("Courriel");

    public static ClaimId IsAdmin => new ClaimId("IsAdmin");

    public static ClaimId Roles => new ClaimId("Roles");
}
