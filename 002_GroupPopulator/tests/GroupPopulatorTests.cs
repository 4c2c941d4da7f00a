/*
 * Runs the built GroupPopulator as a separate dotnet process whose working directory is a fresh
 * temporary folder, so the SQLite catalog files made by MakeCatalogs are the ones it opens. Each
 * test builds the catalogs (or leaves them out), calls Start, then checks the exit code, the
 * printed text or the UTF-16 output.txt left in the folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using Microsoft.Data.Sqlite;
using Xunit;

public class GroupPopulatorTests
{
	private readonly string folder = Directory.CreateTempSubdirectory().FullName;

	// Makes the two catalogs in the folder from the shipped scripts, with the rows given.
	private void MakeCatalogs(string metaverseRows, string groupRows)
	{
		MakeCatalog("MicrosoftIdentityIntegrationServer", "mms_metaverse.sql", "insert into mms_metaverse values " + metaverseRows);
		MakeCatalog("MIIS_Group_Populator", "GroupDefinitions.sql", "insert into GroupDefinitions values " + groupRows);
	}

	private void MakeCatalog(string catalog, string script, string insert)
	{
		// The program opens its Initial Catalog as <catalog>.db in its working directory, so the
		// file name must match the catalog name exactly.
		using var connection = new SqliteConnection("Data Source=" + Path.Combine(folder, catalog + ".db"));
		connection.Open();
		new SqliteCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, script)) + insert, connection).ExecuteNonQuery();
		// Pooled SQLite connections keep the file open after disposal; clearing the pools lets the
		// child process open the file.
		SqliteConnection.ClearAllPools();
	}

	// Runs the built program in the folder as its users do; returns its exit code and what it printed.
	private (int, string) Start(string arguments = "")
	{
		var start = new ProcessStartInfo("dotnet", $"\"{Path.Combine(AppContext.BaseDirectory, "GroupPopulator.dll")}\" {arguments}")
		{
			WorkingDirectory = folder,
			RedirectStandardOutput = true,
		};
		using var process = Process.Start(start)!;
		// Reading all output before WaitForExit keeps the child from blocking on a full pipe.
		var printed = process.StandardOutput.ReadToEnd();
		process.WaitForExit();
		return (process.ExitCode, printed);
	}

	[Fact]
	public void WritesEachPersonOnceAndEachGroupWithItsMembersSkippingAnEmptyDefinition()
	{
		// The person a3 has a NULL display name and is left out everywhere, and G2's empty clause
		// and G4's NULL clause produce no group, leaving only Everyone and Smiths.
		MakeCatalogs(
			"('a1b2c3d4-0000-0000-0000-000000000001', 'person', 'Ann Smith'), ('a1b2c3d4-0000-0000-0000-000000000002', 'person', 'Bob Jones'), ('a3', 'person', NULL)",
			"('{G1}', 'Everyone', 'object_type = ''person'''), ('{G2}', 'Unnamed', ''), ('{G4}', 'No clause', NULL), ('{G3}', 'Smiths', 'displayname like ''%Smith''')");

		var (exitCode, _) = Start();

		Assert.Equal(0, exitCode);
		// The file is read as UTF-16 with CRLF turned into LF, and the expected text ends with two
		// blank lines.
		Assert.Equal("""
			displayname: Ann Smith
			objecttype: person
			uid: {A1B2C3D4-0000-0000-0000-000000000001}

			displayname: Bob Jones
			objecttype: person
			uid: {A1B2C3D4-0000-0000-0000-000000000002}

			displayname: Everyone
			objecttype: group
			uid: {G1}
			member: {A1B2C3D4-0000-0000-0000-000000000001}
			member: {A1B2C3D4-0000-0000-0000-000000000002}

			displayname: Smiths
			objecttype: group
			uid: {G3}
			member: {A1B2C3D4-0000-0000-0000-000000000001}


			""", File.ReadAllText(Path.Combine(folder, "output.txt"), Encoding.Unicode).Replace("\r\n", "\n"));
	}

	[Fact]
	public void AnyArgumentPrintsTheUsage()
	{
		var (exitCode, printed) = Start("help");

		// The cast to sbyte reads the exit code as -2 whether the platform reports it as -2 or as
		// 254.
		Assert.Equal(-2, (sbyte)exitCode);
		Assert.Contains("Usage: GroupPopulator.exe", printed);
	}

	[Theory]
	[InlineData(false, "unable to open database file")]
	[InlineData(true, "no such column: nosuchcolumn")]
	public void AMissingCatalogOrAFailingClauseIsReported(bool catalogs, string message)
	{
		// Without catalogs, the program's read-write open cannot create the missing file, so it
		// fails with "unable to open database file".
		if (catalogs)
			MakeCatalogs("('a1', 'person', 'Ann Smith')", "('{G1}', 'Broken', 'nosuchcolumn = 1')");

		var (exitCode, printed) = Start();

		Assert.Equal(-1, (sbyte)exitCode);
		Assert.Contains("Error: Exception occured", printed);
		Assert.Contains(message, printed);
		Assert.Contains("StackTrace:    at ", printed);
	}
}
