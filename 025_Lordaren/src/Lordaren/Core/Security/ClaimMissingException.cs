/*
 * Exception for a missing claim, offering the three usual exception constructors.
 */
namespace Lordaren.Core.Security;

public class ClaimMissingException : Exception
{
    public ClaimMissingException()
    { }

    public ClaimMissingException(string message) : base(message)
    { }

    public ClaimMissingException(string message, Exception innerException) : base(message, innerException)
    { }
}
