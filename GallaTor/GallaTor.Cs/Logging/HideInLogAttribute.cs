namespace GallaTor.Logging;

/// <summary>Marque une propriété dont la valeur ne doit pas paraître dans les logs.</summary>
[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
public sealed class HideInLogAttribute : Attribute
{
}
