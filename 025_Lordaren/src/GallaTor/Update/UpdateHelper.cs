/*
 * Lists the files of an installed application and compares two file lists into download and delete
 * instructions, matching entries by their ComputeKey value.
 */
using System.IO.Abstractions;
using GallaTor.Extensions;

namespace GallaTor.Update;

public sealed class UpdateHelper
{
	public static IEnumerable<ApplicationFile> ListApplicationFiles(IDirectoryInfo appRootDirectory)
	{
		if (appRootDirectory == null) throw new ArgumentNullException(nameof(appRootDirectory));

		var applicationFiles = new List<ApplicationFile>();

		var fichiers = appRootDirectory.ListFiles("*.*", SearchOption.AllDirectories);

		if (fichiers.Count == 0) return applicationFiles;

		foreach (var fichier in fichiers)
		{
			// Skips files named exactly .env and files whose immediate parent folder is named
			// logs; files in deeper subfolders of logs are still listed.
			if (fichier.Name == ".env") continue;

			if (fichier.Directory!.Name == "logs") continue;

			var applicationFile = new ApplicationFile(fichier, appRootDirectory);

			applicationFiles.Add(applicationFile);
		}
		return applicationFiles;
	}

	public static IEnumerable<UpdateFileInstruction> BuildUpdates(IEnumerable<IApplicationFile> currentAppFiles, IEnumerable<IApplicationFile> publishedFiles)
	{
		if (currentAppFiles == null) throw new ArgumentNullException(nameof(currentAppFiles));

		if (publishedFiles == null) throw new ArgumentNullException(nameof(publishedFiles));

		var currentAppFilesList = new Dictionary<int, IApplicationFile>();

		foreach (var currentAppFile in currentAppFiles)
		{
			// Add throws ArgumentException if two current files share a key.
			currentAppFilesList.Add(currentAppFile.ComputeKey(), currentAppFile);
		}

		var updateInstructions = new List<UpdateFileInstruction>();

		foreach (var publishedFile in publishedFiles)
		{
			int publishKey = publishedFile.ComputeKey();

			currentAppFilesList.TryGetValue(publishKey, out IApplicationFile? appFile);

			if (appFile == null)
			{
				updateInstructions.Add(UpdateFileInstruction.CreateOrUpdate(publishedFile));
			}
			else
			{
				if (!appFile.IsSameAs(publishedFile))
				{
					updateInstructions.Add(UpdateFileInstruction.CreateOrUpdate(publishedFile));
				}
				// Removing the matched entry keeps it out of the delete pass.
				currentAppFilesList.Remove(publishKey);
			}
		}

		// Any current file that no published file matched is scheduled for deletion. Example:
		// current A and B, with published A (not IsSameAs) and C, give download A, download C,
		// delete B.
		foreach (var publishedFile in currentAppFilesList.Values)
		{
			updateInstructions.Add(UpdateFileInstruction.Delete(publishedFile));
		}
		return updateInstructions;
	}
}
