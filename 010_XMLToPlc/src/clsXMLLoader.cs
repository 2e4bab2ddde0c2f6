using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using XMLToPlc;

namespace projXMLLoader
{
	/// <summary>
	/// The XML loader that the tray host projNetXMLLoader creates by ProgId: it reads the production
	/// settings (ServerXMLProd.xcnf) and hands each job XML of the production folder to XMLToPlc.
	/// </summary>
	[ProgId("projXMLLoader.clsXMLLoader")]
	public class clsXMLLoader
	{
		private string appPath = "";
		private string cnfPath = "";
		private readonly Queue<string> errors = new Queue<string>();

		public int refreshZyklus;
		public string serverPathProd = "";

		public string sVersion
		{
			get { return "XMLLoader " + Assembly.GetExecutingAssembly().GetName().Version.ToString(); }
		}

		/// <summary>Each read returns the next pending message, "" when none is left.</summary>
		public string Error
		{
			get { return errors.Count > 0 ? errors.Dequeue() : ""; }
		}

		public void initIt(string applicationPath, string cnfFile)
		{
			appPath = applicationPath;
			cnfPath = cnfFile;
			if (cnfPath == "")
			{
				cnfPath = appPath + "\\ServerXMLProd.xcnf";
			}
			modXMLToPlc.loadConfig();
			reConnect();
		}

		/// <summary>Reads the settings again (after the host saved them).</summary>
		public void reConnect()
		{
			refreshZyklus = 0;
			serverPathProd = "";
			try
			{
				DataSet ds = new DataSet();
				ds.ReadXml(cnfPath);
				foreach (DataTable tbl in ds.Tables)
				{
					if (!tbl.Columns.Contains("Setting") || !tbl.Columns.Contains("Value")) continue;
					foreach (DataRow row in tbl.Rows)
					{
						switch (row["Setting"].ToString().ToUpper())
						{
							case "REFRESHZYKLUS":
								int.TryParse(row["Value"].ToString(), out refreshZyklus);
								break;
							case "SERVERPATHPROD":
								// A relative folder is taken from the current directory.
								serverPathProd = row["Value"].ToString();
								if (serverPathProd != "") serverPathProd = Path.GetFullPath(serverPathProd);
								break;
						}
					}
				}
			}
			catch (Exception ex)
			{
				errors.Enqueue("Error read settings " + cnfPath + ": " + ex.Message);
			}
			if (serverPathProd != "" && !Directory.Exists(serverPathProd))
			{
				errors.Enqueue("Server path not found: " + serverPathProd);
			}
		}

		/// <summary>
		/// Converts one job XML of the production folder (file name only; "" when nothing is
		/// queued). A converted file leaves the folder; a failing one is renamed *.er by XMLToPlc.
		/// </summary>
		public void doScan(string file)
		{
			if (file == "" || serverPathProd == "") return;
			string fName = serverPathProd + "\\" + file;
			if (!File.Exists(fName)) return;
			if (modXMLToPlc.XMLToPlc(0, fName, appPath) == 0)
			{
				File.Delete(fName);
			}
			else
			{
				errors.Enqueue("Error load " + fName + ": " + modXMLToPlc.sErr);
			}
		}

		public void CloseIt()
		{
			errors.Clear();
		}
	}
}
