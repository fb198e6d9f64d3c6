using Lordaren.Core;
using Lordaren.Core.StrongIds;

namespace Lordaren.Elevage.Bellemex.StrongIds;

/// <summary>Identifiant d'un tiers de type entreprise BELLEMEX.</summary>
public sealed record EntrepriseTiersId(string Numero, string CodeBellemex, string NumeroDetenteur, DateTime DateDebutActivite)
	: TiersId(Numero, TypologieTiers.EntrepriseBellemex, CodeBellemex, NumeroDetenteur, DateDebutActivite);
