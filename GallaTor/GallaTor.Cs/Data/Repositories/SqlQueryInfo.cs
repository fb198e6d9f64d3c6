namespace GallaTor.Data.Repositories;

/// <summary>Requête produite par un <see cref="TableMapper{TModel, TModelKey}"/> et ses paramètres.</summary>
public sealed class SqlQueryInfo
{
	public SqlQueryInfo(string sqlText, object queryParameters)
	{
		SqlText = sqlText;
		QueryParameters = queryParameters;
	}

	public string SqlText { get; }

	public object QueryParameters { get; }
}
