namespace Lordaren.Elevage.Bellemex.Repositories;

/// <summary>Accès aux acteurs BELLEMEX.</summary>
public interface IActeurBellemexRepository
{
}
