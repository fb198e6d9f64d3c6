namespace Lordaren.Elevage.Ref.Repositories;

/// <summary>Accès aux lignes de ref.COMPTABILITE.</summary>
public interface IComptabiliteRepository
{
}
