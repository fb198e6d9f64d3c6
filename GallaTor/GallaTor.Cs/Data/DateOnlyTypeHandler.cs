using System.Data;
using Dapper;

namespace GallaTor.Data;

/// <summary>Fait passer un DateOnly par Dapper : en paramètre de type date, et lu d'une colonne date.</summary>
public sealed class DateOnlyTypeHandler : SqlMapper.TypeHandler<DateOnly>
{
	public override DateOnly Parse(object value) => DateOnly.FromDateTime((DateTime)value);

	public override void SetValue(IDbDataParameter parameter, DateOnly value)
	{
		parameter.DbType = DbType.Date;
		parameter.Value = value.ToDateTime();
	}
}
