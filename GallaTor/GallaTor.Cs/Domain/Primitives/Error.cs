namespace GallaTor.Domain.Primitives;

/// <summary>Erreur identifiée par un code, avec son message.</summary>
public class Error
{
	public Error(string code, string message)
	{
		Code = code;
		Message = message;
	}

	public string Code { get; }

	public string Message { get; }

	public override string ToString()
	{
		return $"[{Code}] {Message}";
	}
}
