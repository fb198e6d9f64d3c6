/*
 * Loads an organisme row into a read-only data model. The private constructor passes null to the
 * base and calls LoadFromDb. PopulateFromDb copies each column into the property of the same
 * meaning, keeping nulls in text columns, and returns IdOrganisme wrapped as the key. Only the
 * accounting code gets special null handling before it is wrapped.
 */
using GallaTor.Domain.DataModels;
using Lordaren.Elevage.Ref.StrongIds;

namespace Lordaren.Elevage.Ref.DataModels;

/// <summary>Organisme (ref.ORGANISME) : ses coordonnées, sa période de validité et sa comptabilité.</summary>
public sealed class Organisme : DataModel<OrganismeId, Organisme>
{
	private Organisme(dynamic model) : base(null) => LoadFromDb(model);

	public string LibelleCourt { get; private set; }

	public string LibelleLong { get; private set; }

	public bool EstExterne { get; private set; }

	public string Denomination { get; private set; }

	public string Adresse1 { get; private set; }

	public string Adresse2 { get; private set; }

	public string CodePostal { get; private set; }

	public string Ville { get; private set; }

	public string Telephone { get; private set; }

	public string Fax { get; private set; }

	public string Mail { get; private set; }

	public DateOnly DateDebutValidite { get; private set; }

	public DateOnly? DateFinValidite { get; private set; }

	/// <summary>Comptabilité de l'organisme, null s'il n'en a pas.</summary>
	public ComptabiliteId CodeComptabilite { get; private set; }

	public string NomService { get; private set; }

	public string IdentifiantChambreBellemex { get; private set; }

	public string PrefixeServiceBellemex { get; private set; }

	public string ServiceBellemex { get; private set; }

	protected override OrganismeId PopulateFromDb(dynamic poco, string typeName)
	{
		LibelleCourt = poco.LibelleCourt;
		LibelleLong = poco.LibelleLong;
		// The dynamic value is converted to bool at run time, so a null column throws a binder
		// exception instead of giving false.
		EstExterne = poco.EstExterne;
		Denomination = poco.Denomination;
		Adresse1 = poco.Adresse1;
		Adresse2 = poco.Adresse2;
		// The column is named CPostal, which differs from the property name.
		CodePostal = poco.CPostal;
		Ville = poco.Ville;
		Telephone = poco.Telephone;
		Fax = poco.Fax;
		Mail = poco.Mail;
		DateDebutValidite = poco.DtDebValidite;
		DateFinValidite = poco.DtFinValidite;
		string cdComptabilite = poco.CdComptabilite;
		// The column is read into a string first so it can be tested for null, which leaves
		// CodeComptabilite null rather than a ComptabiliteId holding null.
		CodeComptabilite = cdComptabilite is null ? null : new ComptabiliteId(cdComptabilite);
		NomService = poco.NomService;
		IdentifiantChambreBellemex = poco.IdentifiantChambreBellemex;
		PrefixeServiceBellemex = poco.PrefixeServiceBellemex;
		ServiceBellemex = poco.ServiceBellemex;
		return new OrganismeId(poco.IdOrganisme);
	}
}
