/*
 * Base for log files written in two phases: Prepare creates the file under the application base
 * directory and writes the subclass header, then InternalTerminate appends the subclass footer.
 * The IFileSystem is resolved from the service provider on each call, so it must be registered
 * before either method runs.
 */
using Microsoft.Extensions.DependencyInjection;
using System.IO.Abstractions;

namespace GallaTor.Text;

public abstract class BaseLogFile
{
	private readonly IServiceProvider _serviceProvider;
	private bool _prepared = false;
	private bool _terminated = false;

	string _fileName = string.Empty;

	public BaseLogFile(IServiceProvider serviceProvider)
	{
		_serviceProvider = serviceProvider;
	}

	public string FileName => _fileName;

	public void Prepare(string relativePath, string fileName)
	{
		if (string.IsNullOrWhiteSpace(fileName))
			throw new ArgumentException($"'{nameof(fileName)}' ne peut pas avoir une valeur null ou être un espace blanc.", nameof(fileName));

		// Once the file is terminated, no new preparation is allowed. Before that, Prepare may run
		// again, and it recreates the file.
		if (_terminated) throw new InvalidOperationException($"La préparation du fichier ne peut plus se faire si la phase de finalisation a déja été réalisée.");

		// User service provider

		var fileSystem = _serviceProvider.GetRequiredService<IFileSystem>();

		// Example: "logs/iis" becomes logs\iis on Windows before being joined to the base
		// directory.
		relativePath = relativePath.Replace('/', fileSystem.Path.DirectorySeparatorChar);

		var logDirPath = fileSystem.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, relativePath);

		IDirectoryInfo logDir = fileSystem.DirectoryInfo.New(logDirPath);

		if (!logDir.Exists) logDir.Create();

		string logFilePath = fileSystem.Path.Combine(logDir.FullName, fileName);

		// FileMode.Create truncates an existing file of the same name.
		FileSystemStream iisFileStream = fileSystem.FileStream.New(logFilePath, FileMode.Create);

		using (var writer = new StreamWriter(iisFileStream))
		{
			WriteLogHeader(writer);
			writer.Flush();
			_fileName = logFilePath;
			_prepared = true;
		}
	}

	protected void InternalTerminate()
	{
		// Requires a completed Prepare, which also sets the file path that the footer is appended
		// to.
		if (!_prepared) throw new InvalidOperationException($"La finalisation du fichier ne peut se faire si celui-ci n'a pas d'abord fait l'objet d'une préparation.");

		// User service provider

		var fileSystem = _serviceProvider.GetRequiredService<IFileSystem>();

		FileSystemStream iisFileStream = fileSystem.FileStream.New(_fileName, FileMode.Append);

		using (var writer = new StreamWriter(iisFileStream))
		{
			WriteLogFooter(writer);
			writer.Flush();
			_terminated = true;
		}
	}

	protected abstract void WriteLogHeader(StreamWriter writer);

	protected abstract void WriteLogFooter(StreamWriter writer);
}
