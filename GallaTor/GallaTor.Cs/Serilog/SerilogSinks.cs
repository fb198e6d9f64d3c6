namespace GallaTor.Serilog;

/// <summary>Sortie par défaut des logs Serilog.</summary>
public enum SerilogSinks
{
	Console,
	Debug
}
