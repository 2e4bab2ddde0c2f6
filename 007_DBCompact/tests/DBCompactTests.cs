/*
 * Runs the built DBCompact.exe under mono as a separate process and checks its effect on disk. The
 * test lays out root/tools/dbcompact with the program and JRO.dll copied from the test output. It
 * also creates root/data/a.mdb as a SQLite file full of deleted rows, so compaction has space to
 * free. It then polls the file size, ends the still-running process and checks size, leftovers and
 * row count.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Mono.Data.Sqlite;
using Xunit;

namespace DB_Compact.Tests
{
	public class DBCompactTests
	{
		/// <summary>
		/// Runs one statement with no result; the command is disposed right after.
		/// </summary>
		static void Exec(SqliteConnection c, string sql)
		{
			using (var cmd = new SqliteCommand(sql, c)) cmd.ExecuteNonQuery();
		}

		/// <summary>
		/// The program, started from root/tools/dbcompact, compacts the .mdb files in the folders of root,
		/// here root/data/a.mdb, in place; then it waits on its message and is ended here.
		/// </summary>
		[Fact]
		public void Start_CompactsEveryMdbInTheSubfolders()
		{
			string root = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "dbc" + Guid.NewGuid().ToString("N"))).FullName;
			string exeDir = Directory.CreateDirectory(Path.Combine(root, "tools", "dbcompact")).FullName;
			string data = Directory.CreateDirectory(Path.Combine(root, "data")).FullName;
			foreach (string f in new[] { "DBCompact.exe", "JRO.dll" })
				File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f), Path.Combine(exeDir, f));
			string db = Path.Combine(data, "a.mdb");
			using (var c = new SqliteConnection("Data Source=" + db + ";Version=3;"))
			{
				c.Open();
				Exec(c, "CREATE TABLE T (ID INTEGER PRIMARY KEY AUTOINCREMENT, Txt TEXT(255))");
				// Inserts 200 rows of 250 characters with IDs 1 to 200. The delete keeps IDs 1 to
				// 10, leaving free pages in the file.
				for (int i = 0; i < 200; i++) Exec(c, "INSERT INTO T (Txt) VALUES ('" + new string('x', 250) + "')");
				Exec(c, "DELETE FROM T WHERE ID > 10");
			}
			// Size including the free pages; the compacted file must be smaller than this.
			long before = new FileInfo(db).Length;

			var p = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(exeDir, "DBCompact.exe") + "\"") { UseShellExecute = false });
			try
			{
				var until = DateTime.Now.AddSeconds(30);
				// Polls every 200 ms for up to 30 seconds. Existence is checked first because
				// FileInfo.Length throws on a missing file.
				while (DateTime.Now < until && !(File.Exists(db) && new FileInfo(db).Length < before))
					Thread.Sleep(200);
				// Extra time for the program to finish after the size first drops.
				Thread.Sleep(1500);
			}
			finally
			{
				// Kill throws on an exited process, so it runs only while the process is alive.
				// WaitForExit ensures the process is gone before the file is read.
				if (!p.HasExited) p.Kill();
				p.WaitForExit();
			}

			Assert.True(new FileInfo(db).Length < before);
			Assert.False(File.Exists(Path.Combine(data, "_a.mdb")));
			using (var c = new SqliteConnection("Data Source=" + db + ";Version=3;"))
			{
				c.Open();
				// Compaction must keep the ten remaining rows.
				using (var cmd = new SqliteCommand("SELECT COUNT(*) FROM T", c)) Assert.Equal(10L, (long)cmd.ExecuteScalar());
			}
			Directory.Delete(root, true);
		}
	}
}
