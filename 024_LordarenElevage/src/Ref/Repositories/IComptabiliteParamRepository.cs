namespace Lordaren.Elevage.Ref.Repositories;

/// <summary>Accès aux lignes de ref.COMPTABILITE_PARAM.</summary>
public interface IComptabiliteParamRepository
{
}
