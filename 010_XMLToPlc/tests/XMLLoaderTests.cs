/*
 * Drives clsXMLLoader end to end in a fresh temporary application folder per test. startLoader
 * writes a ServerXMLProd.xcnf with RefreshZyklus 500 and the given production folder. It then
 * calls initIt with an empty file name, so the loader takes that file from the application folder.
 * Converted jobs are written under ProdDat/Jobs of the same folder. Dispose deletes the whole
 * folder, output included.
 */
using System;
using System.IO;
using System.Xml;
using projXMLLoader;
using Xunit;

public class XMLLoaderTests : IDisposable
{
	/// <summary>
	/// xUnit creates one instance per test, so each test gets its own folder.
	/// </summary>
	private readonly string app = Path.Combine(Path.GetTempPath(), "xl" + Guid.NewGuid().ToString("N"));
	private readonly string prod;

	public XMLLoaderTests()
	{
		// ProdXML is not created here: the missing-path test needs it absent, and the other tests
		// create it.
		prod = Path.Combine(app, "ProdXML");
		Directory.CreateDirectory(app);
	}

	public void Dispose()
	{
		Directory.Delete(app, true);
	}

	private clsXMLLoader startLoader(string serverPath)
	{
		// Each setting sits in a row with Setting and Value columns, the shape reConnect looks
		// for.
		File.WriteAllText(Path.Combine(app, "ServerXMLProd.xcnf"),
			"<dataentry><ServerXMLProd><Setting>RefreshZyklus</Setting><Value>500</Value></ServerXMLProd>" +
			"<ServerXMLProd><Setting>ServerPathProd</Setting><Value>" + serverPath + "</Value></ServerXMLProd></dataentry>");
		clsXMLLoader loader = new clsXMLLoader();
		loader.initIt(app, "");
		return loader;
	}

	[Fact]
	public void doScan_ConvertsJobIntoBarPieceAndPrintFiles()
	{
		Directory.CreateDirectory(prod);
		// job1.xml is read from the test's working folder.
		File.Copy("job1.xml", Path.Combine(prod, "job1.xml"));
		clsXMLLoader loader = startLoader(prod);
		Assert.Equal(500, loader.refreshZyklus);

		// Only the file name is passed; the loader joins it to the production folder.
		loader.doScan("job1.xml");

		string job = Path.Combine(app, "ProdDat", "Jobs", "job1");
		Assert.True(File.Exists(Path.Combine(job, "job1.xml")));
		Assert.True(File.Exists(Path.Combine(job, "Pieces", "1.xml")));
		Assert.True(File.Exists(Path.Combine(job, "Prints", "1.xml")));
		XmlDocument bar = new XmlDocument();
		bar.Load(Path.Combine(job, "Bars", "1.xml"));
		// German names become the canonical ones; the rest is 6000 - (1000 + 10) - (2000 + 10).
		Assert.Equal("6000", bar.SelectSingleNode("/dataentry/Bar/Length").InnerText);
		Assert.Equal("2980", bar.SelectSingleNode("/dataentry/Bar/RestLength").InnerText);
		Assert.Equal(2, bar.SelectNodes("/dataentry/Piece").Count);
		Assert.False(File.Exists(Path.Combine(prod, "job1.xml")));
		// Error returns "" when nothing is queued, so this also checks that no step failed.
		Assert.Equal("", loader.Error);
	}

	[Fact]
	public void doScan_JobOfOnlyDotsKeepsTheOtherJobs()
	{
		Directory.CreateDirectory(prod);
		string other = Path.Combine(app, "ProdDat", "Jobs", "job1");
		Directory.CreateDirectory(other);
		// The same job with its name replaced by "." must be refused and must leave the existing
		// job1 folder alone.
		File.WriteAllText(Path.Combine(prod, "dots.xml"), File.ReadAllText("job1.xml").Replace("<Job>job1</Job>", "<Job>.</Job>"));
		clsXMLLoader loader = startLoader(prod);
		// This WinForms timer ticks on this thread. The modal error box pumps messages, so the
		// tick can close the box while doScan waits on it.
		using (System.Windows.Forms.Timer t = new System.Windows.Forms.Timer { Interval = 50 })
		{
			// Closes the error box the failed conversion shows.
			t.Tick += (s, e) => { foreach (System.Windows.Forms.Form f in System.Windows.Forms.Application.OpenForms) { f.Close(); break; } };
			t.Start();
			loader.doScan("dots.xml");
		}

		Assert.True(Directory.Exists(other));
		Assert.Contains("Invalid job name", loader.Error);
	}

	[Fact]
	public void initIt_ReportsMissingServerPathOnce()
	{
		// prod was never created in this test, so reConnect queues the missing-path message.
		clsXMLLoader loader = startLoader(prod);
		Assert.Contains(prod, loader.Error);
		// The first read dequeued the message, so the second read finds the queue empty.
		Assert.Equal("", loader.Error);
	}
}
