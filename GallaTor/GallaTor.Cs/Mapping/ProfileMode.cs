namespace GallaTor.Mapping;

/// <summary>Sens dans lesquels un <see cref="MappingProfile{TSource, TDestination}"/> déclare ses conversions.</summary>
public enum ProfileMode
{
	/// <summary>Source vers destination (lecture) et destination vers source (écriture).</summary>
	Bidirectional,

	/// <summary>Destination vers source seulement (écriture).</summary>
	Reverse
}
