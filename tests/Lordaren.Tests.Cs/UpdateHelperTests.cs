/*
 * Builds installed and published trees in a mock file system, lists both trees, and gives each
 * published file an id. BuildUpdates must then give Delete for a file that is no longer published
 * and Dowload for new or changed files. An unchanged file gets no instruction.
 */
using System.IO.Abstractions.TestingHelpers;
using GallaTor.Update;

namespace Lordaren.Tests;

public class UpdateHelperTests
{
	/// <summary>A published file as the update server knows it: the file with its server id.</summary>
	sealed record PublishedFile(int FileId, IApplicationFile File) : IApplicationFile
	{
		public string NomFichier => File.NomFichier;
		public string? Extension => File.Extension;
		public string CheminRelatif => File.CheminRelatif;
		public long Taille => File.Taille;
		public DateTime DateModif => File.DateModif;
		public string Hash => File.Hash;
	}

	[Fact]
	public void BuildUpdates_DownloadsNewAndChangedFiles_DeletesFilesNoLongerPublished()
	{
		var fs = new MockFileSystem(new Dictionary<string, MockFileData>
		{
			["/installed/app.dll"] = new MockFileData("same"),
			["/installed/lib/data.dll"] = new MockFileData("old content"),
			["/installed/old.dll"] = new MockFileData("gone"),
			["/installed/.env"] = new MockFileData("SECRET=1"),
			["/installed/logs/run.log"] = new MockFileData("log"),
			["/published/app.dll"] = new MockFileData("same"),
			["/published/lib/data.dll"] = new MockFileData("new content"),
			["/published/new.dll"] = new MockFileData("new"),
		});

		var installed = UpdateHelper.ListApplicationFiles(fs.DirectoryInfo.New("/installed")).ToList();
		// The ids are numbered 1, 2, 3 in the order in which the files are listed.
		int id = 0;
		var published = UpdateHelper.ListApplicationFiles(fs.DirectoryInfo.New("/published"))
			.Select(f => (IApplicationFile)new PublishedFile(++id, f)).ToList();

		var instructions = UpdateHelper.BuildUpdates(installed, published)
			.Select(i => $"{i.Action} {i.CheminRelatif.Replace('\\', '/')}/{i.FileFullName}")
			.OrderBy(s => s).ToList();

		// The count of 3 shows that ListApplicationFiles leaves out .env and the files under logs.
		Assert.Equal(3, installed.Count);
		Assert.Equal(new[] { "Delete ./old.dll", "Dowload ./new.dll", "Dowload lib/data.dll" }, instructions);
	}
}
