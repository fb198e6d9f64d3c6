namespace GallaTor.Hosting;

/// <summary>Paramètres d'application liés à une section de la configuration (voir MapSettings).</summary>
public interface IApplicationSettings
{
}
