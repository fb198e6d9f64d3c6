/*
 * Supplies indented JSON serializer options, built anew on every property read.
 */
using System.Text.Json;

namespace GallaTor.Text.Json;

public static class JsonHelper
{
	public static JsonSerializerOptions OptionsWriteIndented => new() { WriteIndented = true };
}
