/*
 * Serializes an object to JSON for logs, using a copy of the caller's options whose resolver masks
 * properties marked with HideInLogAttribute.
 */
using System.Text.Json;
using System.Text.Json.Serialization.Metadata;
using Microsoft.Extensions.Logging;

namespace GallaTor.Logging;

/// <summary>Extensions de <see cref="ILogger"/></summary>
public static class LoggerExtensions
{
	/// <summary>Contenu JSON d'un objet pour les logs : les propriétés marquées <see cref="HideInLogAttribute"/> y valent "***".</summary>
	public static string ConvertToJsonForLog(this ILogger logger, object value, JsonSerializerOptions options)
	{
		var logOptions = new JsonSerializerOptions(options)
		{
			TypeInfoResolver = new DefaultJsonTypeInfoResolver { Modifiers = { HideMarkedProperties } }
		};

		// The runtime type is used, so a derived object's own properties are serialized and masked
		// too, not only those of the declared type.
		return JsonSerializer.Serialize(value, value?.GetType() ?? typeof(object), logOptions);
	}

	static void HideMarkedProperties(JsonTypeInfo typeInfo)
	{
		foreach (JsonPropertyInfo property in typeInfo.Properties)
		{
			if (property.AttributeProvider?.IsDefined(typeof(HideInLogAttribute), true) != true) continue;

			if (property.PropertyType == typeof(string))
			{
				property.Get = _ => "***";
			}
			else
			{
				// Only a string can be replaced by the "***" text, so marked properties of any
				// other type are left out entirely.
				property.ShouldSerialize = (_, _) => false;
			}
		}
	}
}
