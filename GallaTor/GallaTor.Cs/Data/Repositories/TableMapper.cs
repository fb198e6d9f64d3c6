/*
 * Builds parameterized SELECT, INSERT, UPDATE and DELETE text for one table. It reflects once, in
 * the constructor, over the public properties of the row type and the key type. Parameters are
 * named like the properties, and values are read from the given object when each query is built.
 */
using System.Reflection;
using Dapper;

namespace GallaTor.Data.Repositories;

/// <summary>
/// Requêtes élémentaires d'une table : ses colonnes sont les propriétés simples (textes, nombres, dates, énumérations)
/// de <typeparamref name="TModel"/>, sa clé celles de <typeparamref name="TModelKey"/>. Les valeurs passent en
/// paramètres, nommés comme les colonnes.
/// </summary>
public sealed class TableMapper<TModel, TModelKey>
{
	private readonly PropertyInfo[] _keys;
	private readonly PropertyInfo[] _columns;

	public TableMapper(string tableName)
	{
		TableName = tableName;
		_keys = typeof(TModelKey).GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(IsColumn).ToArray();
		// Row properties without a setter are left out. Key properties need no setter because they
		// are only read.
		_columns = typeof(TModel).GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanWrite && IsColumn(p)).ToArray();
	}

	public string TableName { get; }

	public SqlQueryInfo GetSelectAll() => new SqlQueryInfo($"SELECT * FROM {TableName};", null);

	public SqlQueryInfo GetSelectById(TModelKey key) => new SqlQueryInfo($"SELECT * FROM {TableName} WHERE {KeyFilter()};", Parameters(_keys, key));

	public SqlQueryInfo GetInsert(TModel model)
	{
		string columns = string.Join(", ", _columns.Select(p => p.Name));
		string values = string.Join(", ", _columns.Select(p => "@" + p.Name));
		return new SqlQueryInfo($"INSERT INTO {TableName} ({columns}) VALUES ({values});", Parameters(_columns, model));
	}

	public SqlQueryInfo GetUpdate(TModel model)
	{
		// Key columns are skipped in SET, but every column is passed as a parameter, so the WHERE
		// clause finds its key values in the model. For example, columns Id and Name with key Id
		// give SET Name=@Name WHERE (Id=@Id).
		string values = string.Join(", ", _columns.Where(p => !IsKey(p)).Select(p => $"{p.Name}=@{p.Name}"));
		return new SqlQueryInfo($"UPDATE {TableName} SET {values} WHERE {KeyFilter()};", Parameters(_columns, model));
	}

	public SqlQueryInfo GetDelete(TModelKey key) => new SqlQueryInfo($"DELETE FROM {TableName} WHERE {KeyFilter()};", Parameters(_keys, key));

	private string KeyFilter() => string.Join(" AND ", _keys.Select(p => $"({p.Name}=@{p.Name})"));

	private bool IsKey(PropertyInfo property) => _keys.Any(k => k.Name == property.Name);

	private static DynamicParameters Parameters(IEnumerable<PropertyInfo> properties, object source)
	{
		var parameters = new DynamicParameters();
		foreach (PropertyInfo property in properties)
		{
			parameters.Add(property.Name, property.GetValue(source));
		}
		return parameters;
	}

	private static bool IsColumn(PropertyInfo property)
	{
		// Nullable types are unwrapped first, so int? counts as a column just like int.
		Type type = Nullable.GetUnderlyingType(property.PropertyType) ?? property.PropertyType;
		return type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal) || type == typeof(DateTime) ||
			   type == typeof(DateTimeOffset) || type == typeof(Guid) || type == typeof(TimeSpan);
	}
}
