namespace GallaTor.Domain.Entities;

/// <summary>Ligne qui garde qui l'a créée et modifiée, et quand.</summary>
public interface IUpdateTrackingEntity
{
	/// <summary>Identifiant de l'utilisateur de la dernière modification.</summary>
	int UMaj { get; set; }

	/// <summary>Date de la dernière modification.</summary>
	DateTime DMaj { get; set; }

	/// <summary>Identifiant de l'utilisateur qui a créé la ligne.</summary>
	int UCre { get; set; }

	/// <summary>Date de création.</summary>
	DateTime DCre { get; set; }
}
