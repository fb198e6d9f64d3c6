namespace GallaTor.Update;

/// <summary>Action à réaliser sur un fichier lors de la mise à jour.</summary>
public enum UpdateAction
{
	Dowload,
	Delete
}
