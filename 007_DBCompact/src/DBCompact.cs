/*
 * Compacts each .mdb file in the subdirectories of the folder two levels above the executable's
 * folder through the JRO Jet engine, writing an underscore-prefixed copy that then replaces the
 * original; a failure reports the error and skips the rest of that subdirectory.
 */
using System.IO;
using System.Windows.Forms;

namespace DB_Compact
{

	internal class DBCompact
	{
		private JRO.JetEngine objJetEngine;

		public DBCompact()
		{
		}

		public void StartCompact()
		{
			objJetEngine = new JRO.JetEngineClass();
			DirectoryInfo DirInfo = new DirectoryInfo(Application.ExecutablePath);
			foreach (DirectoryInfo SubDirInfo in DirInfo.Parent.Parent.Parent.GetDirectories())
			{
				foreach (FileInfo DBFile in SubDirInfo.GetFiles("*.mdb"))
				{
					if (!CompactDB(DBFile.FullName, ""))
					{
						break;
					}
				}
			}
		}

		private bool CompactDB(string sSourceFile, string sTargetFile)
		{
			try
			{
				if (sTargetFile == "")
				{
					sTargetFile = sSourceFile;
					// Example: C:\db\data.mdb becomes C:\db\_data.mdb, with the underscore placed
					// just after the last separator.
					sTargetFile = sTargetFile.Insert(sTargetFile.LastIndexOf(Path.DirectorySeparatorChar) + 1, "_");
				}

				string sSourceConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + sSourceFile + ";";
				string sTargetConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + sTargetFile + ";";
				objJetEngine.CompactDatabase(sSourceConn, sTargetConn);

				// Reached only after a successful compaction; the compacted copy then takes the
				// original's name.
				File.Delete(sSourceFile);
				File.Move(sTargetFile, sSourceFile);
				return true;
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + "Methode:" + System.Environment.NewLine + ex.TargetSite, ex.Source);
				return false;
			}
		}
	}
}
