namespace Lordaren.Elevage.Ref.Repositories;

/// <summary>Accès aux lignes de ref.COMPTABILITE_SYNC.</summary>
public interface IComptabiliteSyncRepository
{
}
