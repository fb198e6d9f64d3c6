namespace GallaTor.Net.Http;

/// <summary>Construction d'un end-point d'Api Rest : chemin et paramètres de requête.</summary>
public interface IEndpointBuilder
{
	void AddPath(string relativePath);

	void AddPath(params string[] pathParts);

	void AddParam(string key, string value);

	void AddParam(string key, DateTime value);

	void AddParam(string key, int value);

	void AddParam(string key, byte value);

	void AddParam(string key, bool value);
}
