using Lordaren.Core;
using Lordaren.Core.StrongIds;

namespace Lordaren.Belterex.StrongIds;

/// <summary>Identifiant d'un tiers de type cheptel, avec le code du pays de son cheptel.</summary>
public sealed record TiersCheptelId(string CodePays, string Numero, string CodeBellemex, string NumeroDetenteur, DateTime DateDebutActivite)
	: TiersId(Numero, TypologieTiers.Cheptel, CodeBellemex, NumeroDetenteur, DateDebutActivite);
