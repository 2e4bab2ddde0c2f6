/*
 * Converts one job XML file into the per-job XML files under ProdDat\Jobs. The file is read into a
 * DataSet, then column and table names are mapped to fixed names and decimal values are
 * normalized. The job name, bar number and piece number are pushed down the parent-child
 * relations, and treatment rows are gathered into Tool tables with Macro and index values.
 * Selected tables are copied into a new "dataentry" DataSet and written as <job>.xml, with one
 * file per bar, piece and label print. Helpers catch their own exceptions and append to the shared
 * sErr log; XMLToPlc treats any logged text as failure. loadConfig must run first, since empty
 * rename and decimal dictionaries make those steps return at once.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Globalization;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Xml;

namespace XMLToPlc
{
	/// <summary>
	/// All members are static and share paths, the current job name, the config dictionaries and
	/// the error log, so overlapping XMLToPlc calls would overwrite each other's state.
	/// </summary>
	internal sealed class modXMLToPlc
	{
		/// <summary>
		/// Root folder under which ProdDat and ProdDat\Jobs are created; set on each XMLToPlc call
		/// and falls back to Application.StartupPath when the caller passes an empty string.
		/// </summary>
		internal static string appPath;
		private static StringBuilder sb;
		
		/// <summary>
		/// sErrAll keeps every message of the current run as numbered lines for the error file;
		/// sErrLast keeps only the newest message; errNo is the number the next message gets.
		/// </summary>
		private static string sErrAll;
		private static string sErrLast;
		private static int errNo = 0;
		/// <summary>
		/// Reading gives the last message. Setting "" starts a new log and resets numbering to 1;
		/// any other text is appended, so after a reset, setting "a" then "b" gives sErrAll
		/// "\r\nError=1  a\r\nError=2  b" and errNo 3.
		/// </summary>
		public static string sErr
		{
			get
			{
				return sErrLast;
			}
			set
			{
				if (Strings.StrComp(value, "", CompareMethod.Text) == 0) {
					sErrAll = "";
					sErrLast = "";
					errNo = 1;
				} else {
					sErrAll = sErrAll + "\r\nError=" + Conversions.ToString(errNo) + "  " + value;
					sErrLast = value;
					errNo = checked(errNo + 1);
				}
			}
		}
		internal static bool flagStop = true;

		
		/// <summary>
		/// Returns 0 when no error text was logged during the run and 1 otherwise. Every step runs
		/// in its own try block, so a failing step is logged and the later steps still run on
		/// whatever state it left.
		/// </summary>
		public static int XMLToPlc(short vOption, string fName, string applicationPath)
		{
			int result;
			DataSet xmlData = null;
			DataSet dataSet = new DataSet("dataentry");
			bool first = false;
			int barNo = 0;
			string jobName = "";
			// Cleared so the error-file location falls back to the input file's folder when the
			// run fails before a job folder is chosen.
			destJobPath = "";
			result = 0;
			// Resets the shared log; the success test at the end depends on sErr starting empty.
			sErr = "";
			appPath = applicationPath;
			if (Strings.StrComp(appPath, "", CompareMethod.Text) == 0)
			{
				appPath = Application.StartupPath;
			}
			// Each folder level is created in its own try block, so a failure is logged and the
			// next level is still attempted.
			destPath = appPath + "\\ProdDat";
			try
			{
				if (!Directory.Exists(destPath))
				{
					Directory.CreateDirectory(destPath);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
			// destPath ends as <appPath>\ProdDat\Jobs; isJobName and every write helper build job
			// folders directly beneath it.
			destPath = appPath + "\\ProdDat\\Jobs";
			try
			{
				if (!Directory.Exists(destPath))
				{
					Directory.CreateDirectory(destPath);
				}
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				sErr = ex3.ToString();
				ProjectData.ClearProjectError();
			}
			try
			{
				xmlData = new DataSet();
				// The DTD is ignored and the resolver is null, so reading the input does not fetch
				// any external resource.
				XmlReaderSettings readerSettings = new XmlReaderSettings();
				readerSettings.DtdProcessing = DtdProcessing.Ignore;
				readerSettings.XmlResolver = null;
				using (XmlReader xmlReader = XmlReader.Create(fName, readerSettings))
				{
					// ReadXml infers one DataTable per repeating element and links nested elements
					// through DataRelations; the later steps walk those relations.
					xmlData.ReadXml(xmlReader);
				}
				// The job name defaults to the file name without extension, so an input file
				// "J42.xml" gives "J42" unless the rows carry their own Job value.
				jobName = Path.GetFileNameWithoutExtension(fName);
				try
				{
					// Order matters. Columns are renamed before the decimal check and the table
					// renaming; the later steps look tables up by the canonical names that
					// renameTables assigns.
					renameColumns(xmlData);
				}
				catch (Exception ex5)
				{
					ProjectData.SetProjectError(ex5);
					sErr = ex5.ToString();
					ProjectData.ClearProjectError();
				}
				try
				{
					checkColumVars(xmlData);
				}
				catch (Exception ex7)
				{
					ProjectData.SetProjectError(ex7);
					sErr = ex7.ToString();
					ProjectData.ClearProjectError();
				}
				try
				{
					renameTables(ref xmlData);
				}
				catch (Exception ex9)
				{
					ProjectData.SetProjectError(ex9);
					sErr = ex9.ToString();
					ProjectData.ClearProjectError();
				}
				try
				{
					// Seeds aktJob with the file-derived name; insJobName replaces it with the
					// first row's Job value when one is present.
					aktJob = jobName;
					insertJobName(xmlData, jobName);
				}
				catch (Exception ex11)
				{
					ProjectData.SetProjectError(ex11);
					sErr = ex11.ToString();
					ProjectData.ClearProjectError();
				}
				try
				{
					// Bar values are pushed only to direct children, while Piece and Tools values
					// are pushed through every level below.
					addRelVal(xmlData, "Bar", "BarNo", false);
					addRelVal(xmlData, "Piece", "PieceNo", true);
					addRelVal(xmlData, "Tools", "PieceNo", true);
					addRelVal(xmlData, "SteelBar", "BarNo", false);
					addRelVal(xmlData, "SteelPiece", "PieceNo", true);
					addRelVal(xmlData, "SteelTools", "PieceNo", true);
				}
				catch (Exception ex13)
				{
					ProjectData.SetProjectError(ex13);
					sErr = ex13.ToString();
					ProjectData.ClearProjectError();
				}
				try
				{
					// The first two calls only stamp Macro and index values. If no Tool table
					// exists, Treatment becomes Tool. The third call then moves each treatment
					// child table's rows into Tool.
					addToolUpr(xmlData, "Tools", "");
					addToolUpr(xmlData, "Treatment", "");
					// The non-short-circuit & evaluates both Contains calls; the rename happens
					// only when Tool is missing and Treatment exists.
					if (!xmlData.Tables.Contains("Tool") & xmlData.Tables.Contains("Treatment"))
					{
						xmlData.Tables["Treatment"].TableName = "Tool";
					}
					addToolUpr(xmlData, "Tools", "Tool");
				}
				catch (Exception ex15)
				{
					ProjectData.SetProjectError(ex15);
					sErr = ex15.ToString();
					ProjectData.ClearProjectError();
				}
				try
				{
					addToolUpr(xmlData, "SteelTools", "");
					addToolUpr(xmlData, "SteelTreatment", "");
					if (!xmlData.Tables.Contains("SteelTool") & xmlData.Tables.Contains("SteelTreatment"))
					{
						xmlData.Tables["SteelTreatment"].TableName = "SteelTool";
					}
					addToolUpr(xmlData, "SteelTools", "SteelTool");
				}
				catch (Exception ex17)
				{
					ProjectData.SetProjectError(ex17);
					sErr = ex17.ToString();
					ProjectData.ClearProjectError();
				}
				try
				{
					// Profile processing child tables are collected into ProfileTool in the same
					// way.
					addToolUpr(xmlData, "ProfileData", "ProfileTool");
				}
				catch (Exception ex19)
				{
					ProjectData.SetProjectError(ex19);
					sErr = ex19.ToString();
					ProjectData.ClearProjectError();
				}
				// Renumbers index 0..n-1 in every table, including tables built by copyRow, whose
				// per-call numbering restarts at 0 and would otherwise repeat.
				System.Collections.IEnumerator tableEnumerator = null;
				try
				{
					tableEnumerator = xmlData.Tables.GetEnumerator();
					while (tableEnumerator.MoveNext())
					{
						DataTable dataTable = (DataTable)tableEnumerator.Current;
						addIndexRow(dataTable.Rows);
					}
				}
				finally
				{
					if (tableEnumerator is IDisposable) (tableEnumerator as IDisposable).Dispose();
				}
				try
				{
					// Only these tables reach the output DataSet, and addTblData skips any that
					// are missing or empty.
					addTblData(xmlData, dataSet, "Bar");
					addTblData(xmlData, dataSet, "Piece");
					addTblData(xmlData, dataSet, "Tool");
					addTblData(xmlData, dataSet, "Treatment");
					addTblData(xmlData, dataSet, "LabelPrintData");
					addTblData(xmlData, dataSet, "Contour");
					addTblData(xmlData, dataSet, "SteelBar");
					addTblData(xmlData, dataSet, "SteelPiece");
					addTblData(xmlData, dataSet, "SteelTool");
					addTblData(xmlData, dataSet, "SteelTreatment");
					// Job, BarNo and PieceNo are removed from the profile tables before they are
					// copied, so those files carry no job-specific columns.
					cleanFromJob(xmlData, "ProfileHeader");
					addTblData(xmlData, dataSet, "ProfileHeader");
					cleanFromJob(xmlData, "ProfileTool");
					addTblData(xmlData, dataSet, "ProfileTool");
					cleanFromJob(xmlData, "ProfileSteelHeader");
					addTblData(xmlData, dataSet, "ProfileSteelHeader");
					// The job name is checked before it becomes a path; the thrown exception is
					// caught below and only its message is logged.
					if (!isJobName(aktJob))
					{
						throw new ArgumentException("Invalid job name: " + aktJob);
					}
					destJobPath = destPath + "\\" + aktJob;
					// An existing job folder is deleted recursively so that no bar, piece or print
					// files are left over from an earlier run of the same job.
					if (Directory.Exists(destJobPath))
					{
						try
						{
							Directory.Delete(destJobPath, true);
						}
						catch (Exception ex21)
						{
							ProjectData.SetProjectError(ex21);
							sErr = "Error delete Path " + destJobPath + "   " + ex21.ToString();
							ProjectData.ClearProjectError();
						}
						try
						{
							// Polls up to 40 times at 100 ms (about 4 seconds) until the folder is
							// really gone, because the delete can complete after Delete returns.
							int waitCount = 40;
							while (waitCount > 0)
							{
								if (!Directory.Exists(destJobPath))
								{
									waitCount = 0;
									break;
								}
								Thread.Sleep(100);
								waitCount--;
							}
						}
						catch (Exception ex23)
						{
							ProjectData.SetProjectError(ex23);
							ProjectData.ClearProjectError();
						}
					}
					try
					{
						Directory.CreateDirectory(destJobPath);
					}
					catch (Exception ex25)
					{
						ProjectData.SetProjectError(ex25);
						sErr = ex25.ToString();
						ProjectData.ClearProjectError();
					}
					// The complete job file is written as <destPath>\<job>\<job>.xml.
					dataSet.WriteXml(destJobPath + "\\" + aktJob + ".xml");
				}
				catch (Exception ex27)
				{
					ProjectData.SetProjectError(ex27);
					// Only Message is logged here, so an invalid job name shows as "Invalid job
					// name: <name>" without a stack trace.
					sErr = ex27.Message;
					ProjectData.ClearProjectError();
				}
				try
				{
					// first = true makes writeBarsXML forget its cached folder, so the Bars and
					// Pieces folders are checked again in the freshly created job folder.
					first = true;
					first = true;
					if (dataSet.Tables.Contains("Bar"))
					{
						System.Collections.IEnumerator enumerator = dataSet.Tables["Bar"].Rows.GetEnumerator();
						while (enumerator.MoveNext())
						{
							DataRow dataRow = (DataRow)enumerator.Current;
							try
							{
								jobName = Conversions.ToString(dataRow["job"]);
								barNo = Conversions.ToInteger(dataRow["BarNo"]);
								// Rows with an empty job or BarNo 0 are skipped. Missing or
								// non-numeric values throw and are logged for that row only, and
								// the loop goes on.
								if (Strings.StrComp(jobName, "", CompareMethod.Text) != 0 & barNo != 0)
                                {
                                    writeBarsXML(ref first, jobName, dataSet, barNo);
                                }
                            }
							catch (Exception ex29)
							{
								ProjectData.SetProjectError(ex29);
								sErr = "No Job or BarNo found! " + ex29.ToString();
								ProjectData.ClearProjectError();
							}
						}
					}
					// Reset again so writePrintXML also starts without a cached folder.
					first = true;
					if (dataSet.Tables.Contains("LabelPrintData"))
					{
						System.Collections.IEnumerator enumerator2 = dataSet.Tables["LabelPrintData"].Rows.GetEnumerator();
						while (enumerator2.MoveNext())
						{
							DataRow dataRow2 = (DataRow)enumerator2.Current;
							try
							{
								string printJob = Conversions.ToString(dataRow2["job"]);
								int pieceNo = Conversions.ToInteger(dataRow2["PieceNo"]);
								if (Strings.StrComp(printJob, "", CompareMethod.Text) != 0 & pieceNo != 0)
                                {
                                    writePrintXML(ref first, printJob, dataSet, pieceNo);
                                }
                            }
							catch (Exception ex31)
							{
								ProjectData.SetProjectError(ex31);
								sErr = "No Job or PieceNo found! " + ex31.ToString();
								ProjectData.ClearProjectError();
							}
						}
					}
				}
				catch (Exception ex33)
				{
					ProjectData.SetProjectError(ex33);
					sErr = ex33.ToString();
					ProjectData.ClearProjectError();
				}
			}
			catch (Exception ex35)
			{
				ProjectData.SetProjectError(ex35);
				sErr = "Error load xml !" + ex35.ToString();
				ProjectData.ClearProjectError();
			}
			if (Strings.StrComp(sErr, "", CompareMethod.Text) != 0)
			{
				try
				{
					if (File.Exists(fName))
					{
						if (File.Exists(fName + ".er"))
						{
							File.Delete(fName + ".er");
						}
						File.Move(fName, fName + ".er");
					}
				}
				catch (Exception ex37)
				{
					ProjectData.SetProjectError(ex37);
					sErr = ex37.ToString();
					ProjectData.ClearProjectError();
				}
				// The log text can span several lines (exception text with a stack trace), so only
				// its first line, the exception type and message, goes into the message box.
				string firstErrLine = sErr;
				string[] array;
				array = firstErrLine.Split(new char[]
				{
					'\r'
				});
				firstErrLine = array[0];
				// The system-modal message box blocks this call until the user closes it.
				Interaction.MsgBox(" Error generate XML data: " + fName + "\r\n" + firstErrLine, MsgBoxStyle.SystemModal, null);
				string path = fName + ".er.txt";
				if (Strings.StrComp(destJobPath, "", CompareMethod.Text) != 0)
				{
					path = destJobPath + "\\err.txt";
				}
				if (File.Exists(path))
				{
					File.Delete(path);
				}
				File.WriteAllText(path, sErrAll);
				result = 1;
			} else {
				// On success, an error text left from an earlier failed run of the same file is
				// deleted.
				if (File.Exists(fName + ".er.txt")) {
					File.Delete(fName + ".er.txt");
				}
			}
			return result;
		}

		/// <summary>
		/// Overwritten by XMLToPlc with &lt;appPath&gt;\ProdDat\Jobs before any helper uses it.
		/// </summary>
		private static string destPath = Application.StartupPath;
		private static string aktJob = "";
		private static string destJobPath = "";
		private static int teileNr = 0;
		/// <summary>
		/// Keys are upper-case source column names and values are canonical names; filled by
		/// loadConfig and read by renameColumns.
		/// </summary>
		private static Dictionary<string, string> colRenameAttribute = new Dictionary<string, string>();
		/// <summary>
		/// Upper-case attribute name mapped to its configured compare mark ("=", "*" or another
		/// text); loadConfig splits it into the two sets below.
		/// </summary>
		private static Dictionary<string, string> colDecimal = new Dictionary<string, string>();
		/// <summary>
		/// Upper-case column names that get decimal normalization only on an exact match.
		/// </summary>
		private static Dictionary<string, string> colDecimalEq = new Dictionary<string, string>();
		/// <summary>
		/// Upper-case name parts; any column whose upper-case caption contains one of them gets
		/// decimal normalization.
		/// </summary>
		private static Dictionary<string, string> colDecimalIn = new Dictionary<string, string>();
		/// <summary>
		/// Hold the last job folder each writer prepared, so the folder checks run once per job
		/// rather than once per row.
		/// </summary>
		private static string lastBarsJobPath = "";
		private static string lastPrintJobPath = "";
		private static string lastFilteredJobPath = "";
		/// <summary>
		/// Writes Bars\&lt;bar&gt;.xml with the bar row, its pieces and their tools, and writes
		/// each piece's own file on the way. It sets destJobPath, which writePieceXML then reads,
		/// so it must prepare the folder before the piece files are written.
		/// </summary>
		private static void writeBarsXML(ref bool first, string job, DataSet tds, int bar)
		{
			if (first)
			{
				lastBarsJobPath = "";
				first = false;
			}
			if (!isJobName(job))
			{
				sErr = "Invalid job name: " + job;
				return;
			}
			try
			{
				// Rebuilt for every call because rows may name different jobs; the folders are
				// created only when the path differs from the cached one.
				modXMLToPlc.destJobPath = modXMLToPlc.destPath + "\\" + job;
				if (Operators.CompareString(modXMLToPlc.destJobPath, lastBarsJobPath, false) != 0)
				{
					if (!Directory.Exists(modXMLToPlc.destJobPath))
					{
						Directory.CreateDirectory(modXMLToPlc.destJobPath);
					}
					if (!Directory.Exists(modXMLToPlc.destJobPath + "\\Bars"))
					{
						Directory.CreateDirectory(modXMLToPlc.destJobPath + "\\Bars");
					}
					if (!Directory.Exists(modXMLToPlc.destJobPath + "\\Pieces"))
					{
						Directory.CreateDirectory(modXMLToPlc.destJobPath + "\\Pieces");
					}
					lastBarsJobPath = modXMLToPlc.destJobPath;
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
			try
			{
				DataTable tbl = null;
				DataTable tbl2 = null;
				DataTable tbl3 = null;
				DataView dataView = new DataView();
				DataView dataView2 = new DataView();
				DataView dataView3 = new DataView();
				DataSet dataSet = new DataSet("dataentry");
				int rowIndex = 0;
				double givenRestLength = 0.0;
				double restLength = 0.0;
				dataView = tds.Tables["Bar"].DefaultView;
				// Setting RowFilter on the table's shared DefaultView replaces whatever filter an
				// earlier call left, e.g. "BarNo=5".
				dataView.RowFilter = "BarNo=" + Conversions.ToString(bar);
				try
				{
					// Val reads the leading number of the text, so "2480" gives 2480 and
					// non-numeric text gives 0; when the view has no row, the exception is caught
					// and 0 is used.
					givenRestLength = Conversion.Val(dataView[0]["RestLength"].ToString());
				}
				catch (Exception ex3)
				{
					ProjectData.SetProjectError(ex3);
					givenRestLength = 0.0;
					ProjectData.ClearProjectError();
				}
				// ToTable copies only the filtered rows. The index column is dropped so the bar
				// file carries no index attribute.
				tbl = dataView.ToTable();
				tbl.Columns.Remove("index");
				dataSet.Tables.Add(tbl);
				if (tds.Tables.Contains("Piece"))
				{
					// The piece rows of this bar are renumbered 0.. in the copy, which leaves the
					// source table unchanged.
					dataView2 = tds.Tables["Piece"].DefaultView;
					dataView2.RowFilter = "BarNo=" + Conversions.ToString(bar);
					tbl2 = dataView2.ToTable();
					rowIndex = 0;
					System.Collections.IEnumerator enumerator = tbl2.Rows.GetEnumerator();
					while (enumerator.MoveNext())
					{
						DataRow dataRow = (DataRow)enumerator.Current;
						dataRow["index"] = rowIndex;
						rowIndex = checked(rowIndex + 1);
						// Each piece adds its length plus 10 to the used length.
						restLength += Conversion.Val(RuntimeHelpers.GetObjectValue(dataRow["Length"])) + 10.0;
					}
					dataSet.Tables.Add(tbl2);
					// A rest length given in the input wins. Otherwise it is the bar length minus
					// the used length: a 6000 bar with pieces 1500 and 2000 uses 3520 and leaves
					// 2480. A result of exactly -10 is set to 0.
					if (givenRestLength > 0.0)
					{
						restLength = givenRestLength;
					}
					else
					{
						restLength = Conversion.Val(tbl.Rows[0]["Length"].ToString()) - restLength;
						if (restLength == -10.0)
						{
							restLength = 0.0;
						}
					}
					tbl.Rows[0]["RestLength"] = restLength;
				}
				// The tool filter is built as "PieceNo=3 or PieceNo=4" from the bar's pieces; with
				// no piece rows it stays empty, and the view then returns every Tool row.
				if (tds.Tables.Contains("Tool"))
				{
					string rowFilter = "";
					System.Collections.IEnumerator enumerator2 = dataView2.GetEnumerator();
					while (enumerator2.MoveNext())
					{
						DataRowView dataRowView = (DataRowView)enumerator2.Current;
						if (Operators.CompareString(rowFilter, "", false) == 0)
						{
							rowFilter = Conversions.ToString(Operators.ConcatenateObject("PieceNo=", dataRowView["PieceNo"]));
						} else {
							rowFilter = Conversions.ToString(Operators.ConcatenateObject(rowFilter + " or PieceNo=", dataRowView["PieceNo"]));
						}
						// Each piece's own file is written while the filter is being built, into
						// the folder chosen above.
						writePieceXML(tds, Conversions.ToInteger(dataRowView["PieceNo"]));
					}
					dataView3 = tds.Tables["Tool"].DefaultView;
					dataView3.RowFilter = rowFilter;
					tbl3 = dataView3.ToTable();
					rowIndex = 0;
					System.Collections.IEnumerator enumerator3 = tbl3.Rows.GetEnumerator();
					while (enumerator3.MoveNext())
					{
						DataRow dataRow2 = (DataRow)enumerator3.Current;
						dataRow2["index"] = rowIndex;
						rowIndex = checked(rowIndex + 1);
					}
					dataSet.Tables.Add(tbl3);
				}
				dataSet.WriteXml(modXMLToPlc.destJobPath + "\\Bars\\" + Conversions.ToString(bar) + ".xml");
			}
			catch (Exception ex5)
			{
				ProjectData.SetProjectError(ex5);
				sErr = ex5.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Writes Pieces\&lt;piece&gt;.xml with the Piece rows of that number (index removed) and
		/// their Tool rows renumbered 0..; a missing table is simply left out of the file.
		/// </summary>
		private static void writePieceXML(DataSet tds, int piece)
		{
			try
			{
				DataTable tbl = null;
				DataTable tbl2 = null;
				DataTable tbl3 = null;
				DataView dataView = new DataView();
				DataView dataView2 = new DataView();
				DataView dataView3 = new DataView();
				DataSet dataSet = new DataSet("dataentry");
				int rowIndex = 0;
				if (tds.Tables.Contains("Piece"))
				{
					dataView2 = tds.Tables["Piece"].DefaultView;
					dataView2.RowFilter = "PieceNo=" + Conversions.ToString(piece);
					tbl2 = dataView2.ToTable();
					tbl2.Columns.Remove("index");
					dataSet.Tables.Add(tbl2);
				}
				if (tds.Tables.Contains("Tool"))
				{
					dataView3 = tds.Tables["Tool"].DefaultView;
					dataView3.RowFilter = "PieceNo=" + Conversions.ToString(piece);
					tbl3 = dataView3.ToTable();
					rowIndex = 0;
					System.Collections.IEnumerator enumerator = tbl3.Rows.GetEnumerator();
					while (enumerator.MoveNext())
					{
						DataRow dataRow = (DataRow)enumerator.Current;
						dataRow["index"] = rowIndex;
						rowIndex = checked(rowIndex + 1);
					}
					dataSet.Tables.Add(tbl3);
				}
				dataSet.WriteXml(modXMLToPlc.destJobPath + "\\Pieces\\" + Conversions.ToString(piece) + ".xml");
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Writes Prints\&lt;piece&gt;.xml with the LabelPrintData rows of one piece number. It
		/// caches its folder separately from writeBarsXML, since it creates the Prints folder
		/// instead.
		/// </summary>
		private static void writePrintXML(ref bool first, string job, DataSet tds, int piece)
		{
			if (first)
			{
				lastPrintJobPath = "";
				first = false;
			}
			if (!isJobName(job))
			{
				sErr = "Invalid job name: " + job;
				return;
			}
			try
			{
				modXMLToPlc.destJobPath = modXMLToPlc.destPath + "\\" + job;
				if (Operators.CompareString(modXMLToPlc.destJobPath, lastPrintJobPath, false) != 0)
				{
					if (!Directory.Exists(modXMLToPlc.destJobPath))
					{
						Directory.CreateDirectory(modXMLToPlc.destJobPath);
					}
					if (!Directory.Exists(modXMLToPlc.destJobPath + "\\Prints"))
					{
						Directory.CreateDirectory(modXMLToPlc.destJobPath + "\\Prints");
					}
					lastPrintJobPath = modXMLToPlc.destJobPath;
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
			try
			{
				DataTable tbl = null;
				DataView dataView = new DataView();
				DataSet dataSet = new DataSet("dataentry");
				int num = 0;
				dataView = tds.Tables["LabelPrintData"].DefaultView;
				dataView.RowFilter = "PieceNo=" + Conversions.ToString(piece);
				tbl = dataView.ToTable();
				tbl.Columns.Remove("index");
				dataSet.Tables.Add(tbl);
				dataSet.WriteXml(modXMLToPlc.destJobPath + "\\Prints\\" + Conversions.ToString(piece) + ".xml");
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				sErr = ex3.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Writes Bars\Sum.xml with one row per distinct Job, Profile, Color and Length of the Bar
		/// table, and a Count of the matching bars in each row.
		/// </summary>
		private static void writeFilteredXML(ref bool first, string job, DataSet ds)
		{
			if (first)
			{
				lastFilteredJobPath = "";
				first = false;
			}
			if (!isJobName(job))
			{
				sErr = "Invalid job name: " + job;
				return;
			}
			try
			{
				destJobPath = destPath + "\\" + job;
				if (Operators.CompareString(destJobPath, lastFilteredJobPath, false) != 0)
				{
					if (!Directory.Exists(destJobPath))
					{
						Directory.CreateDirectory(destJobPath);
					}
					lastFilteredJobPath = destJobPath;
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
			try
			{
				DataTable dataTable = null;
				DataView dataView = new DataView();
				DataSet dataSet = new DataSet("dataentry");
				int rowIndex = 0;
				ArrayList arrayList = new ArrayList();
				int barCount = 0;
				dataView = ds.Tables["Bar"].DefaultView;
				dataView.RowFilter = "";
				arrayList.Add("Job");
				arrayList.Add("Profile");
				arrayList.Add("Color");
				arrayList.Add("Length");
				// ToTable with distinct set to true keeps one row per combination of the four
				// listed columns; Count and index are added afterwards because they are not in the
				// source view.
				dataTable = dataView.ToTable("Bar", true, (string[])arrayList.ToArray(typeof(string)));
				if (!dataTable.Columns.Contains("Count"))
				{
					DataColumn dataColumn = new DataColumn("Count");
					dataColumn.DefaultValue = 0;
					dataColumn.ColumnMapping = MappingType.Element;
					dataTable.Columns.Add(dataColumn);
				}
				if (!dataTable.Columns.Contains("index"))
				{
					DataColumn dataColumn2 = new DataColumn("index");
					dataColumn2.DefaultValue = 0;
					dataColumn2.ColumnMapping = MappingType.Attribute;
					dataTable.Columns.Add(dataColumn2);
				}
				rowIndex = 0;
				System.Collections.IEnumerator enumerator = dataTable.Rows.GetEnumerator();
				while (enumerator.MoveNext())
				{
					DataRow dataRow = (DataRow)enumerator.Current;
					// Filters the shared view back to the bars matching this group. Length goes
					// through Val, so "6000" and "6000.0" both match 6000.
					dataView.RowFilter = string.Concat(new string[]
					{
						"Job='",
						dataRow["Job"].ToString(),
						"' and Profile='",
						dataRow["Profile"].ToString(),
						"' and Color='",
						dataRow["Color"].ToString(),
						"' and Length=",
						Conversions.ToString(Conversion.Val(dataRow["Length"].ToString()))
					});
					dataRow["Count"] = dataView.Count;
					dataRow["index"] = rowIndex;
					rowIndex = checked(rowIndex + 1);
					barCount = checked(barCount + dataView.Count);
				}
				dataView.RowFilter = "";
				// The group counts must add up to the total bar count: three bars in groups of 2
				// and 1 give 3. Any difference is logged as an error, and the file is still
				// written.
				if (barCount != dataView.Count)
				{
					sErr = "Error write SumBars Count not equal!";
				}
				dataSet.Tables.Add(dataTable);
				dataSet.WriteXml(destJobPath + "\\Bars\\Sum.xml");
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				sErr = ex3.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Accepts a job name only when it forms exactly one folder level directly below destPath;
		/// any exception makes it false.
		/// </summary>
		private static bool isJobName(string job)
		{
			try
			{
				// Null names and names containing characters invalid in file names, such as '\' or
				// ':', are rejected first.
				if (job == null || job.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
				{
					return false;
				}
				// Compares the parent of the resolved job folder with destPath, ignoring case.
				// "J1" passes; ".." resolves above destPath and fails; "" resolves to destPath
				// itself, whose parent is ProdDat, so it also fails.
				string basePath = Path.GetFullPath(destPath).TrimEnd('\\');
				string fullPath = Path.GetFullPath(destPath + "\\" + job).TrimEnd('\\', '/');
				return string.Equals(Path.GetDirectoryName(fullPath), basePath, StringComparison.OrdinalIgnoreCase);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
				return false;
			}
		}

		/// <summary>
		/// Tables that are missing or have no rows are skipped. A copy is added because a DataTable
		/// can belong to only one DataSet, so the source table stays in ds.
		/// </summary>
		private static void addTblData(DataSet ds, DataSet dsn, string tblName)
		{
			try
			{
				if (ds.Tables.Contains(tblName) && ds.Tables[tblName].Rows.Count > 0)
				{
					DataTable table = ds.Tables[tblName].Copy();
					dsn.Tables.Add(table);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Drops Job, BarNo and PieceNo from one table when they exist; a missing table is ignored.
		/// </summary>
		private static void cleanFromJob(DataSet ds, string tblName)
		{
			try
			{
				if (ds.Tables.Contains(tblName))
				{
					DataTable dataTable = ds.Tables[tblName];
					if (dataTable.Columns.Contains("Job"))
					{
						dataTable.Columns.Remove("Job");
					}
					if (dataTable.Columns.Contains("BarNo"))
					{
						dataTable.Columns.Remove("BarNo");
					}
					if (dataTable.Columns.Contains("PieceNo"))
					{
						dataTable.Columns.Remove("PieceNo");
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Runs checkVal on every row of every column whose upper-case caption matches a decimal
		/// rule; it returns at once when no rule is loaded.
		/// </summary>
		private static void checkColumVars(DataSet ds)
		{
			if (colDecimalEq.Count == 0 & colDecimalIn.Count == 0)
			{
				return;
			}
			try
			{
				System.Collections.IEnumerator enumerator = ds.Tables.GetEnumerator();
				while (enumerator.MoveNext())
				{
					DataTable dataTable = (DataTable)enumerator.Current;
					System.Collections.IEnumerator enumerator2 = null;
					try
					{
						enumerator2 = dataTable.Columns.GetEnumerator();
						while (enumerator2.MoveNext())
						{
							DataColumn dataColumn = (DataColumn)enumerator2.Current;
							bool isDecimal = false;
							// Keys are upper case (see createConfigSection), so the caption is
							// uppercased before the lookups.
							string key = dataColumn.Caption.ToUpper();
							if (colDecimalEq.ContainsKey(key))
							{
								isDecimal = true;
							}
							// Substring rules: with the default "*" rule on LENGTH, the columns
							// LENGTH and RESTLENGTH both match.
							Dictionary<string, string>.KeyCollection.Enumerator enumerator3 = colDecimalIn.Keys.GetEnumerator();
							while (enumerator3.MoveNext())
							{
								string namePart = enumerator3.Current;
								if (key.IndexOf(namePart) >= 0)
								{
									isDecimal = true;
								}
							}
							if (isDecimal)
							{
								System.Collections.IEnumerator enumerator4 = dataTable.Rows.GetEnumerator();
								while (enumerator4.MoveNext())
								{
									DataRow row = (DataRow)enumerator4.Current;
									try
									{
										modXMLToPlc.checkVal(row, dataColumn.Caption);
									}
									catch (Exception ex)
									{
										ProjectData.SetProjectError(ex);
										ProjectData.ClearProjectError();
									}
								}
							}
						}
					}
					finally
					{
                        if (enumerator2 is IDisposable) (enumerator2 as IDisposable).Dispose();
					}
				}
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				sErr = ex3.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Rewrites a non-empty cell as a number parsed in the current culture, and first swaps the
		/// decimal separator to the one that culture uses. With "," as separator, "12.5" becomes
		/// "12,5" and parses as 12.5; empty cells are left unchanged.
		/// </summary>
		private static void checkVal(DataRow row, string cap)
		{
			try
			{
				string value = row[cap].ToString();
				double number = 0.0;
				if (Strings.Len(value) > 0)
				{
					// Only the two separators "." and "," are swapped, so text with thousands
					// separators can fail to parse and end up in the catch block below.
					if (Operators.CompareString(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ",", false) == 0)
					{
						number = Conversions.ToDouble(row[cap].ToString().Replace(".", ","));
					} else {
						number = Conversions.ToDouble(row[cap].ToString().Replace(",", "."));
					}
					row[cap] = number;
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				string rowLabel = "";
				try
				{
					// The error label names the bar, but a piece number overwrites it when the
					// table has both columns.
					if (row.Table.Columns.Contains("BarNo"))
					{
						rowLabel = "Bar=" + row["BarNo"].ToString();
					}
					if (row.Table.Columns.Contains("PieceNo"))
					{
						rowLabel = " Piece=" + row["PieceNo"].ToString();
					}
				}
				catch (Exception ex3)
				{
					ProjectData.SetProjectError(ex3);
					ProjectData.ClearProjectError();
				}
				sErr = string.Concat(new string[]
				{
					row.Table.TableName,
					"  ",
					rowLabel,
					"  ",
					cap,
					"=",
					row[cap].ToString(),
					"   ",
					ex.ToString()
				});
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Renames every column whose upper-case name is a key in colRenameAttribute. A rename that
		/// clashes with an existing column throws, is swallowed, and that column keeps its name.
		/// </summary>
		private static void renameColumns(DataSet ds)
		{
			if (colRenameAttribute.Count == 0)
			{
				return;
			}
			try
			{
				System.Collections.IEnumerator enumerator = ds.Tables.GetEnumerator();
				while (enumerator.MoveNext())
				{
					DataTable dataTable = (DataTable)enumerator.Current;
					try
					{
						System.Collections.IEnumerator enumerator2 = null;
						try
						{
							enumerator2 = dataTable.Columns.GetEnumerator();
							while (enumerator2.MoveNext())
							{
								DataColumn dataColumn = (DataColumn)enumerator2.Current;
								try
								{
									if (colRenameAttribute.ContainsKey(dataColumn.ColumnName.ToUpper()))
									{
										dataColumn.ColumnName = colRenameAttribute[dataColumn.ColumnName.ToUpper()];
									}
								}
								catch (Exception ex)
								{
									ProjectData.SetProjectError(ex);
									ProjectData.ClearProjectError();
								}
							}
						}
						finally
						{
                            if (enumerator2 is IDisposable) (enumerator2 as IDisposable).Dispose();
						}
					}
					catch (Exception ex3)
					{
						ProjectData.SetProjectError(ex3);
						sErr = ex3.ToString();
						ProjectData.ClearProjectError();
					}
				}
			}
			catch (Exception ex5)
			{
				ProjectData.SetProjectError(ex5);
				sErr = ex5.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Maps the German or English alias of each table to one fixed table name; unknown names
		/// are kept. Every table then gets an index column written as an XML attribute, and all its
		/// other attribute columns are written as elements.
		/// </summary>
		private static void renameTables(ref DataSet ds)
		{
			try
			{
				System.Collections.IEnumerator enumerator = ds.Tables.GetEnumerator();
				while (enumerator.MoveNext())
				{
					DataTable dataTable = (DataTable)enumerator.Current;
					try
					{
						string tableName = dataTable.TableName.ToUpper();
						// Matching uses the upper-case table name, so "Bar", "BAR" and "bar" all
						// land on "Bar". Renaming to a name that another table already has throws,
						// and the error is logged.
						switch (tableName)
						{
							case "DATEI":
							case "FILE":
							case "DATAENTRY":
								dataTable.TableName = "dataentry";
								break;
							case "OPTIZUSCHNITTDATEN":
							case "OPTICUTTINGDATA":
							case "PRODDATA":
								dataTable.TableName = "ProdData";
								break;
							case "OPTIDATA":
							case "OPTIDATEN":
							case "BARS":
							case "SCHWEISSPUTZDATEN":
							case "WELDINGCLEANERDATA":
							case "TEILEFERTIGUNG":
							case "PIECEPRODUCTION":
								dataTable.TableName = "Bars";
								break;
							case "STABDATEN":
							case "BARDATA":
							case "BAR":
							case "FENSTERDATEN":
							case "WINDOWSDATA":
							case "TEILBELADEDATEN":
							case "PIECELOADING":
								dataTable.TableName = "Bar";
								// Bar and Piece tables get the columns later steps and the output
								// files expect, with defaults ("" or 0), when the input lacks
								// them.
								try
								{
									if (!dataTable.Columns.Contains("Profile"))
									{
										DataColumn dataColumn = new DataColumn("Profile");
										dataColumn.DefaultValue = "";
										dataColumn.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn);
									}
									if (!dataTable.Columns.Contains("Course"))
									{
										DataColumn dataColumn2 = new DataColumn("Course");
										dataColumn2.DefaultValue = 0;
										dataColumn2.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn2);
									}
									if (!dataTable.Columns.Contains("Color"))
									{
										DataColumn dataColumn3 = new DataColumn("Color");
										dataColumn3.DefaultValue = "";
										dataColumn3.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn3);
									}
									if (!dataTable.Columns.Contains("RestPieceNo"))
									{
										DataColumn dataColumn4 = new DataColumn("RestPieceNo");
										dataColumn4.DefaultValue = 0;
										dataColumn4.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn4);
									}
									if (!dataTable.Columns.Contains("RestCode"))
									{
										DataColumn dataColumn5 = new DataColumn("RestCode");
										dataColumn5.DefaultValue = 0;
										dataColumn5.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn5);
									}
									if (!dataTable.Columns.Contains("RestLength"))
									{
										DataColumn dataColumn6 = new DataColumn("RestLength");
										dataColumn6.DefaultValue = 0;
										dataColumn6.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn6);
									}
								}
								catch (Exception ex)
								{
									ProjectData.SetProjectError(ex);
									sErr = ex.ToString();
									ProjectData.ClearProjectError();
								}
								break;
							case "TEILEDATEN":
							case "PIECEDATA":
							case "PIECE":
							case "FENSTERTEILEDATEN":
							case "WINDOWPIECEDATA":
								dataTable.TableName = "Piece";
								try
								{
									if (!dataTable.Columns.Contains("Profile"))
									{
										DataColumn dataColumn = new DataColumn("Profile");
										dataColumn.DefaultValue = "";
										dataColumn.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn);
									}
									if (!dataTable.Columns.Contains("Course"))
									{
										DataColumn dataColumn2 = new DataColumn("Course");
										dataColumn2.DefaultValue = 0;
										dataColumn2.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn2);
									}
									if (!dataTable.Columns.Contains("Color"))
									{
										DataColumn dataColumn3 = new DataColumn("Color");
										dataColumn3.DefaultValue = "";
										dataColumn3.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn3);
									}
									if (!dataTable.Columns.Contains("CarriageNo"))
									{
										DataColumn dataColumn4 = new DataColumn("CarriageNo");
										dataColumn4.DefaultValue = 0;
										dataColumn4.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn4);
									}
									if (!dataTable.Columns.Contains("CaseNo"))
									{
										DataColumn dataColumn5 = new DataColumn("CaseNo");
										dataColumn5.DefaultValue = 0;
										dataColumn5.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn5);
									}
									if (!dataTable.Columns.Contains("Steel"))
									{
										DataColumn dataColumn6 = new DataColumn("Steel");
										dataColumn6.DefaultValue = 0;
										dataColumn6.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn6);
									}
									if (!dataTable.Columns.Contains("SteelNo"))
									{
										DataColumn dataColumn7 = new DataColumn("SteelNo");
										dataColumn7.DefaultValue = "";
										dataColumn7.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn7);
									}
									if (!dataTable.Columns.Contains("SteelLength"))
									{
										DataColumn dataColumn8 = new DataColumn("SteelLength");
										dataColumn8.DefaultValue = 0;
										dataColumn8.ColumnMapping = MappingType.Element;
										dataTable.Columns.Add(dataColumn8);
									}
								}
								catch (Exception ex3)
								{
									ProjectData.SetProjectError(ex3);
									ProjectData.ClearProjectError();
								}
								break;
							case "WERKZEUGDATEN":
							case "TOOLDATA":
							case "TOOLS":
							case "FENSTERWERKZEUGDATEN":
							case "WINDOWTOOLDATA":
								dataTable.TableName = "Tools";
								break;
							case "PROFILBEARB":
							case "TREATMENT":
							case "FENSTERBEARB":
							case "WINDOWTREATMENT":
								dataTable.TableName = "Treatment";
								break;
							case "KONTUR":
							case "CONTOUR":
								dataTable.TableName = "Contour";
								break;
							case "ETIKETTENDATEN":
							case "LABELPRINTDATA":
								dataTable.TableName = "LabelPrintData";
								break;
							case "DRUCKDATEN":
							case "PRINTDATA":
								dataTable.TableName = "PrintData";
								break;
							case "DRUCKDATEN1":
							case "PRINTDATA1":
								dataTable.TableName = "PrintData1";
								break;
							case "DRUCKDATEN2":
							case "PRINTDATA2":
								dataTable.TableName = "PrintData2";
								break;
							case "TINTENDRUCKDATEN":
							case "INCJETPRINTDATA":
								dataTable.TableName = "InkJetPrintData";
								break;
							case "PRINTVARS":
								dataTable.TableName = "PrintVars";
								break;
							case "STEELOPTIDATA":
							case "STAHLOPTIDATEN":
							case "STEELBARS":
								dataTable.TableName = "SteelBars";
								break;
							case "STAHLSTABDATEN":
							case "STEELBARDATA":
							case "STEELBAR":
								dataTable.TableName = "SteelBar";
								break;
							case "STAHLTEILEDATEN":
							case "STEELPIECEDATA":
							case "STEELPIECE":
								dataTable.TableName = "SteelPiece";
								break;
							case "STAHLWERKZEUGDATEN":
							case "STEELTOOLDATA":
							case "STEELTOOLS":
								dataTable.TableName = "SteelTools";
								break;
							case "STAHLBEARB":
							case "STEELTREATMENT":
								dataTable.TableName = "SteelTreatment";
								break;
							case "PROFILDATEN":
							case "PROFILEDATA":
								dataTable.TableName = "ProfileData";
								break;
							case "PROFILKOPF":
							case "PROFILEHEADER":
								dataTable.TableName = "ProfileHeader";
								break;
							case "STAHLKOPF":
							case "STEELHEADER":
								dataTable.TableName = "ProfileSteelHeader";
								break;
							case "STAHLDATEN":
							case "STEELDATA":
								dataTable.TableName = "ProfileSteelData";
								break;
						}
					}
					catch (Exception ex5)
					{
						ProjectData.SetProjectError(ex5);
						sErr = ex5.ToString();
						ProjectData.ClearProjectError();
					}
					// After this block every table has index as its only attribute column, so
					// addIndexRow and the write helpers can set it on every table.
					try
					{
						if (!dataTable.Columns.Contains("index"))
						{
							DataColumn dataColumn9 = new DataColumn("index");
							dataColumn9.DefaultValue = 0;
							dataColumn9.ColumnMapping = MappingType.Attribute;
							dataTable.Columns.Add(dataColumn9);
						} else {
							dataTable.Columns["index"].ColumnMapping = MappingType.Attribute;
						}
					}
					catch (Exception ex7)
					{
						ProjectData.SetProjectError(ex7);
						sErr = ex7.ToString();
						ProjectData.ClearProjectError();
					}
					try
					{
						System.Collections.IEnumerator enumerator2 = dataTable.Columns.GetEnumerator();
						while (enumerator2.MoveNext())
						{
							DataColumn dataColumn10 = (DataColumn)enumerator2.Current;
							try
							{
								if (Operators.CompareString(dataColumn10.ColumnName, "index", false) != 0 && dataColumn10.ColumnMapping == MappingType.Attribute)
								{
									dataColumn10.ColumnMapping = MappingType.Element;
								}
							}
							catch (Exception ex9)
							{
								ProjectData.SetProjectError(ex9);
								ProjectData.ClearProjectError();
							}
						}
					}
					catch (Exception ex11)
					{
						ProjectData.SetProjectError(ex11);
						sErr = ex11.ToString();
						ProjectData.ClearProjectError();
					}
				}
			}
			catch (Exception ex13)
			{
				ProjectData.SetProjectError(ex13);
				sErr = ex13.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Fills the Job column of the bar-level table and pushes the value into all descendant
		/// rows; the Bars parent table is used in preference to Bar, and likewise for steel. The
		/// shared first flag makes the first row found across both calls set aktJob.
		/// </summary>
		private static void insertJobName(DataSet ds, string filename)
		{
			bool first = true;
			try
			{
				if (ds.Tables.Contains("Bars"))
				{
					modXMLToPlc.insJobName(ds, "Bars", filename, ref first);
				} else {
					modXMLToPlc.insJobName(ds, "Bar", filename, ref first);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
			try
			{
				if (ds.Tables.Contains("SteelBars"))
				{
					modXMLToPlc.insJobName(ds, "SteelBars", filename, ref first);
				} else {
					modXMLToPlc.insJobName(ds, "SteelBar", filename, ref first);
				}
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				sErr = ex3.ToString();
				ProjectData.ClearProjectError();
			}
			try
			{
				modXMLToPlc.insProfileName(ds, "ProfileData");
			}
			catch (Exception ex5)
			{
				ProjectData.SetProjectError(ex5);
				sErr = ex5.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Makes sure the table has a Job column. A "name" column is renamed to Job; otherwise an
		/// empty Job column is added when none exists.
		/// </summary>
		private static void insJobName(DataSet ds, string tblName, string filename, ref bool first)
		{
			
			try
			{
				string value = "";
				if (ds.Tables.Contains(tblName))
				{
					if (ds.Tables[tblName].Columns.Contains("name"))
					{
						ds.Tables[tblName].Columns["name"].ColumnName = "Job";
					} else if (!ds.Tables[tblName].Columns.Contains("Job")) {
						DataColumn dataColumn = new DataColumn();
						dataColumn.ColumnName = "Job";
						dataColumn.DefaultValue = "";
						dataColumn.ColumnMapping = MappingType.Element;
						ds.Tables[tblName].Columns.Add(dataColumn);
					}
					if (ds.Tables[tblName].Rows.Count > 0)
					{
						System.Collections.IEnumerator enumerator = ds.Tables[tblName].Rows.GetEnumerator();
						while (enumerator.MoveNext())
						{
							DataRow dataRow = (DataRow)enumerator.Current;
							// A row without a Job value gets the file-derived name. A row with one
							// keeps it, without its extension, so "J42.xml" becomes "J42".
							value = filename;
							if (Operators.CompareString(dataRow["Job"].ToString(), "", false) != 0)
							{
								value = dataRow["Job"].ToString();
								value = Path.GetFileNameWithoutExtension(value);
								dataRow["Job"] = value;
							}
							// The first row fixes aktJob; any later row with a different job name
							// is logged as an error, so one input file may carry only one job.
							if (first)
							{
								aktJob = value;
								first = false;
							} else if (Operators.CompareString(aktJob, value, false) != 0) {
								sErr = "Different Jobnames not allowed! " + value + "/" + aktJob;
							}
							// Pushed through every relation level, so all descendant rows carry
							// the same Job value as their bar row.
							modXMLToPlc.setRelCapValue(dataRow, "Job", value, true);
						}
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Pushes each non-empty Profile value of the table down to all descendant rows.
		/// </summary>
		private static void insProfileName(DataSet ds, string tblName)
		{
			string val = "";
			try
			{
				if (ds.Tables.Contains(tblName) && ds.Tables[tblName].Columns.Contains("Profile") && ds.Tables[tblName].Rows.Count > 0)
				{
					System.Collections.IEnumerator enumerator = ds.Tables[tblName].Rows.GetEnumerator();
					while (enumerator.MoveNext())
					{
						DataRow dataRow = (DataRow)enumerator.Current;
						if (Operators.CompareString(dataRow["Profile"].ToString(), "", false) != 0)
						{
							val = dataRow["Profile"].ToString();
							modXMLToPlc.setRelCapValue(dataRow, "Profile", val, true);
						}
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// For every child relation of the row's table, the child table gets a cap column when
		/// missing, and each child row of this row is set to val. When recurs is true, the same is
		/// done for the children's children, down through every level.
		/// </summary>
		private static void setRelCapValue(DataRow row, string cap, string val, bool recurs)
		{
			try
			{
				System.Collections.IEnumerator enumerator = row.Table.ChildRelations.GetEnumerator();
				while (enumerator.MoveNext())
				{
					DataRelation dataRelation = (DataRelation)enumerator.Current;
					try
					{
						try
						{
							// The added column has no default, so child rows not reached through a
							// parent row stay DBNull in it.
							if (!dataRelation.ChildTable.Columns.Contains(cap))
							{
								DataColumn dataColumn = new DataColumn(cap);
								dataColumn.ColumnMapping = MappingType.Element;
								dataRelation.ChildTable.Columns.Add(dataColumn);
							}
						}
						catch (Exception ex)
						{
							ProjectData.SetProjectError(ex);
							ProjectData.ClearProjectError();
						}
						DataRow[] childRows = row.GetChildRows(dataRelation.RelationName);
						for (int i = 0; i < childRows.Length; i++)
						{
							DataRow dataRow = childRows[i];
							try
							{
								dataRow[cap] = val;
							}
							catch (Exception ex3)
							{
								ProjectData.SetProjectError(ex3);
								sErr = ex3.ToString();
								ProjectData.ClearProjectError();
							}
							try
							{
								if (dataRow.Table.ChildRelations.Count > 0 && recurs)
								{
									modXMLToPlc.setRelCapValue(dataRow, cap, val, recurs);
								}
							}
							catch (Exception ex5)
							{
								ProjectData.SetProjectError(ex5);
								sErr = ex5.ToString();
								ProjectData.ClearProjectError();
							}
						}
					}
					catch (Exception ex7)
					{
						ProjectData.SetProjectError(ex7);
						sErr = ex7.ToString();
						ProjectData.ClearProjectError();
					}
				}
			}
			catch (Exception ex9)
			{
				ProjectData.SetProjectError(ex9);
				sErr = ex9.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// When the table already has the column, each row's existing value is pushed down to its
		/// children. When the column has to be added, only a BarNo column is filled, from the row's
		/// PieceNo, so a row with PieceNo "7" gets BarNo "7".
		/// </summary>
		private static void addRelVal(DataSet ds, string tName, string cap, bool recurs)
		{
			bool columnAdded = false;
			try
			{
				if (ds.Tables.Contains(tName))
				{
					try
					{
						if (!ds.Tables[tName].Columns.Contains(cap))
						{
							DataColumn dataColumn = new DataColumn(cap);
							dataColumn.DefaultValue = "";
							dataColumn.ColumnMapping = MappingType.Element;
							ds.Tables[tName].Columns.Add(dataColumn);
							columnAdded = true;
						}
					}
					catch (Exception ex)
					{
						ProjectData.SetProjectError(ex);
						sErr = ex.ToString();
						ProjectData.ClearProjectError();
					}
					System.Collections.IEnumerator enumerator = null;
					try
					{
						enumerator = ds.Tables[tName].Rows.GetEnumerator();
						while (enumerator.MoveNext())
						{
							DataRow dataRow = (DataRow)enumerator.Current;
							try
							{
								// The added column holds "" by default, so for an added PieceNo
								// column nothing is pushed and the column stays empty.
								if (!columnAdded)
								{
									string val = dataRow[cap].ToString();
									modXMLToPlc.setRelCapValue(dataRow, cap, val, recurs);
								}
								else
								{
									if (cap == "BarNo")
									{
										if (ds.Tables[tName].Columns.Contains("PieceNo"))
										{
											string pieceNo = dataRow["PieceNo"].ToString();
											try
											{
												dataRow["BarNo"] = pieceNo;
												modXMLToPlc.setRelCapValue(dataRow, cap, pieceNo, recurs);
											}
											catch (Exception ex3)
											{
												ProjectData.SetProjectError(ex3);
												ProjectData.ClearProjectError();
											}
										}
									}
								}
							}
							catch (Exception ex5)
							{
								ProjectData.SetProjectError(ex5);
								sErr = ex5.ToString();
								ProjectData.ClearProjectError();
							}
						}
					}
					finally
					{
                        if (enumerator is IDisposable) (enumerator as IDisposable).Dispose();
					}
				}
			}
			catch (Exception ex7)
			{
				ProjectData.SetProjectError(ex7);
				sErr = ex7.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Switches every attribute column of the table to element mapping. Mapping belongs to the
		/// column, so the result equals a single pass over the columns; a table with no rows is
		/// left unchanged.
		/// </summary>
		private static void changeAttribute(DataTable tbl)
		{
			try
			{
				System.Collections.IEnumerator enumerator = tbl.Rows.GetEnumerator();
				while (enumerator.MoveNext())
				{
					DataRow row = (DataRow)enumerator.Current;
					System.Collections.IEnumerator enumerator2 = null;
					try
					{
						enumerator2 = tbl.Columns.GetEnumerator();
						while (enumerator2.MoveNext())
						{
							DataColumn dataColumn = (DataColumn)enumerator2.Current;
							try
							{
								if (dataColumn.ColumnMapping == MappingType.Attribute)
								{
									dataColumn.ColumnMapping = MappingType.Element;
								}
							}
							catch (Exception ex)
							{
								ProjectData.SetProjectError(ex);
								ProjectData.ClearProjectError();
							}
						}
					}
					finally
					{
                        if (enumerator2 is IDisposable) (enumerator2 as IDisposable).Dispose();
					}
				}
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				sErr = ex3.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Runs setToolUpr once for each row of the table; a missing table is ignored.
		/// </summary>
		private static void addToolUpr(DataSet ds, string tblName, string copyToTbl = "")
		{
			try
			{
				if (ds.Tables.Contains(tblName))
				{
					DataTable tbl = ds.Tables[tblName];
					System.Collections.IEnumerator enumerator = tbl.Rows.GetEnumerator();
					while (enumerator.MoveNext())
					{
						DataRow row = (DataRow)enumerator.Current;
						setToolUpr(tbl, row, copyToTbl);
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// A table without child relations gets a Macro column holding its own name, and the row's
		/// index is set to 0. Otherwise each child table that has rows for this row gets Macro set
		/// to its table name and an index running across all such tables. Those rows are also moved
		/// into copyToTbl when a target is given.
		/// </summary>
		private static void setToolUpr(DataTable tbl, DataRow row, string copyToTbl)
		{
			try
			{
				int rowIndex = 0;
				if (tbl.ChildRelations.Count == 0)
				{
					string tableName = tbl.TableName;
					if (Operators.CompareString(tableName, "", false) != 0)
					{
						if (!tbl.Columns.Contains("Macro"))
						{
							DataColumn dataColumn = new DataColumn("Macro");
							dataColumn.DefaultValue = "";
							dataColumn.ColumnMapping = MappingType.Element;
							tbl.Columns.Add(dataColumn);
						}
						row["Macro"] = tableName;
						row["index"] = rowIndex;
					}
				} else {
					// Relations are visited from last to first. If the last child table has one
					// row for this parent and the one before it has two, they get index 0, then 1
					// and 2.
					int relationIndex = tbl.ChildRelations.Count - 1;
					while (relationIndex >= 0)
					{
						DataRelation dataRelation = tbl.ChildRelations[relationIndex];
						try
						{
							string childTableName = dataRelation.ChildTable.TableName;
							if (Operators.CompareString(childTableName, "", false) != 0)
							{
								string upperName = childTableName.ToUpper();
								// Header tables and tables already named Tool or SteelTool are
								// never stamped or copied, and neither is a child table with no
								// rows for this parent.
								if ((Operators.CompareString(upperName, "PROFILEHEADER", false) != 0 && Operators.CompareString(upperName, "PROFILESTEELHEADER", false) != 0 && Operators.CompareString(upperName, "PROFILESTEELDATA", false) != 0 && Operators.CompareString(upperName, "TOOL", false) != 0 && Operators.CompareString(upperName, "STEELTOOL", false) != 0) && row.GetChildRows(dataRelation.RelationName).Length > 0)
								{
									if (!dataRelation.ChildTable.Columns.Contains("Macro"))
									{
										DataColumn dataColumn2 = new DataColumn("Macro");
										dataColumn2.DefaultValue = "";
										dataColumn2.ColumnMapping = MappingType.Element;
										dataRelation.ChildTable.Columns.Add(dataColumn2);
									}
									DataRow[] childRows = row.GetChildRows(dataRelation.RelationName);
									for (int i = 0; i < childRows.Length; i++)
									{
										DataRow dataRow = childRows[i];
										dataRow["Macro"] = childTableName;
										dataRow["index"] = rowIndex;
										rowIndex = checked(rowIndex + 1);
									}
									// copyRow moves every row of the child table, not only this
									// parent's, and then empties it. For later parent rows
									// GetChildRows then returns nothing, so the same rows are not
									// copied twice.
									if (Operators.CompareString(copyToTbl, "", false) != 0)
									{
										modXMLToPlc.copyRow(dataRelation, copyToTbl, childTableName);
									}
								}
							}
						}
						catch (Exception ex)
						{
							ProjectData.SetProjectError(ex);
							ProjectData.ClearProjectError();
						}
						relationIndex = checked(relationIndex - 1);
					}
				}
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				sErr = ex3.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Appends all rows of the relation's child table to the table newTblName, which is created
		/// when missing. Each copied row gets Macro set to upr and an index numbered from 0 for
		/// this call. The tables below the child table are then detached and removed, and the child
		/// table is emptied.
		/// </summary>
		private static void copyRow(DataRelation rel, string newTblName, string upr)
		{
			try
			{
				DataTable dataTable;
				if (rel.ChildTable.DataSet.Tables.Contains(newTblName))
				{
					dataTable = rel.ChildTable.DataSet.Tables[newTblName];
				} else {
					dataTable = new DataTable(newTblName);
					rel.ChildTable.DataSet.Tables.Add(dataTable);
				}
				try
				{
					// The target table gains every column of the source it lacks, so after several
					// calls it holds the columns of every child table copied into it; index stays
					// an attribute and the rest become elements.
					System.Collections.IEnumerator enumerator = rel.ChildTable.Columns.GetEnumerator();
					while (enumerator.MoveNext())
					{
						DataColumn dataColumn = (DataColumn)enumerator.Current;
						if (!dataTable.Columns.Contains(dataColumn.ColumnName))
						{
							DataColumn dataColumn2 = new DataColumn(dataColumn.ColumnName);
							dataColumn2.DefaultValue = RuntimeHelpers.GetObjectValue(dataColumn.DefaultValue);
							if (Operators.CompareString(dataColumn2.ColumnName, "index", false) == 0)
							{
								dataColumn2.ColumnMapping = MappingType.Attribute;
							} else {
								dataColumn2.ColumnMapping = MappingType.Element;
							}
							dataTable.Columns.Add(dataColumn2);
						}
					}
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					sErr = ex.ToString();
					ProjectData.ClearProjectError();
				}
				if (!dataTable.Columns.Contains("Macro"))
				{
					DataColumn dataColumn3 = new DataColumn("Macro");
					dataColumn3.DefaultValue = "";
					dataColumn3.ColumnMapping = MappingType.Element;
					dataTable.Columns.Add(dataColumn3);
				}
				if (!dataTable.Columns.Contains("index"))
				{
					DataColumn dataColumn4 = new DataColumn("index");
					dataColumn4.DefaultValue = "0";
					dataColumn4.ColumnMapping = MappingType.Attribute;
					dataTable.Columns.Add(dataColumn4);
				}
				int rowIndex = 0;
				System.Collections.IEnumerator enumerator2 = rel.ChildTable.Rows.GetEnumerator();
				while (enumerator2.MoveNext())
				{
					DataRow row = (DataRow)enumerator2.Current;
					try
					{
						DataRow dataRow2 = dataTable.NewRow();
						System.Collections.IEnumerator enumerator3 = dataTable.Columns.GetEnumerator();
						while (enumerator3.MoveNext())
						{
							DataColumn dataColumn5 = (DataColumn)enumerator3.Current;
							try
							{
								// Target columns the source table lacks throw on the lookup; that
								// value is skipped and the target keeps the column default.
								dataRow2[dataColumn5.ColumnName] = RuntimeHelpers.GetObjectValue(row[dataColumn5.ColumnName]);
							}
							catch (Exception ex3)
							{
								ProjectData.SetProjectError(ex3);
								ProjectData.ClearProjectError();
							}
						}
						dataRow2["Macro"] = upr;
						// This numbering restarts at 0 for every call and is later replaced by the
						// renumbering pass in XMLToPlc.
						dataRow2["index"] = rowIndex;
						dataTable.Rows.Add(dataRow2);
						rowIndex = checked(rowIndex + 1);
					}
					catch (Exception ex5)
					{
						ProjectData.SetProjectError(ex5);
						sErr = ex5.ToString();
						ProjectData.ClearProjectError();
					}
				}
				try
				{
					// Relations and constraints of the tables below the child table are dropped,
					// and those tables removed, first, so no relation from them remains when the
					// child rows are cleared.
					int relationIndex = rel.ChildTable.ChildRelations.Count - 1;
					while (relationIndex >= 0)
					{
						modXMLToPlc.delConstrain(rel.ChildTable.ChildRelations[relationIndex].ChildTable);
						relationIndex = checked(relationIndex - 1);
					}
				}
				catch (Exception ex7)
				{
					ProjectData.SetProjectError(ex7);
					sErr = ex7.ToString();
					ProjectData.ClearProjectError();
				}
				try
				{
					// Emptying the source table is what stops later calls from finding and copying
					// the same rows again.
					rel.ChildTable.Rows.Clear();
				}
				catch (Exception ex9)
				{
					ProjectData.SetProjectError(ex9);
					sErr = ex9.ToString();
					ProjectData.ClearProjectError();
				}
			}
			catch (Exception ex11)
			{
				ProjectData.SetProjectError(ex11);
				sErr = ex11.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Detaches a table and the tables directly below it from their DataSet. For each child
		/// relation, from last to first, it removes the child table's constraint named after the
		/// relation, then the relations, the constraints and the child table. Finally it clears the
		/// table's own parent relations and constraints and removes the table itself. Every step
		/// has its own try block, so a failing step does not stop the rest.
		/// </summary>
		private static void delConstrain(DataTable tbl)
		{
			try
			{
				if (tbl.ChildRelations.Count > 0)
				{
					// A short counter is used here; checked arithmetic would throw if the relation
					// count exceeded 32767.
					for (short relationIndex = checked((short)(tbl.ChildRelations.Count - 1)); relationIndex >= 0; relationIndex = checked((short)(relationIndex - 1)))
					{
						try
						{
							tbl.ChildRelations[(int)relationIndex].ChildTable.Constraints.Remove(tbl.ChildRelations[(int)relationIndex].RelationName);
						}
						catch (Exception ex)
						{
							ProjectData.SetProjectError(ex);
							ProjectData.ClearProjectError();
						}
						try
						{
							tbl.ChildRelations.RemoveAt((int)relationIndex);
						}
						catch (Exception ex3)
						{
							ProjectData.SetProjectError(ex3);
							ProjectData.ClearProjectError();
						}
						try
						{
							tbl.ChildRelations.Clear();
						}
						catch (Exception ex5)
						{
							ProjectData.SetProjectError(ex5);
							ProjectData.ClearProjectError();
						}
						try
						{
							tbl.ParentRelations.Clear();
						}
						catch (Exception ex7)
						{
							ProjectData.SetProjectError(ex7);
							ProjectData.ClearProjectError();
						}
						try
						{
							tbl.Constraints.Clear();
						}
						catch (Exception ex9)
						{
							ProjectData.SetProjectError(ex9);
							ProjectData.ClearProjectError();
						}
						try
						{
							tbl.DataSet.Tables.Remove(tbl.ChildRelations[(int)relationIndex].ChildTable.TableName);
						}
						catch (Exception ex11)
						{
							ProjectData.SetProjectError(ex11);
							ProjectData.ClearProjectError();
						}
					}
				}
			}
			catch (Exception ex13)
			{
				ProjectData.SetProjectError(ex13);
				ProjectData.ClearProjectError();
			}
			// These run even when the table had no child relations, so the table always ends up
			// unlinked and out of its DataSet.
			try
			{
				tbl.ParentRelations.Clear();
			}
			catch (Exception ex15)
			{
				ProjectData.SetProjectError(ex15);
				ProjectData.ClearProjectError();
			}
			try
			{
				tbl.Constraints.Clear();
			}
			catch (Exception ex17)
			{
				ProjectData.SetProjectError(ex17);
				ProjectData.ClearProjectError();
			}
			try
			{
				tbl.DataSet.Tables.Remove(tbl.TableName);
			}
			catch (Exception ex19)
			{
				ProjectData.SetProjectError(ex19);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Sets index 0, 1, 2, … in row order. A collection with no index column throws on the
		/// first row, and that is logged.
		/// </summary>
		private static void addIndexRow(DataRowCollection rows)
		{
			try
			{
				int rowIndex = 0;
				System.Collections.IEnumerator enumerator = rows.GetEnumerator();
				while (enumerator.MoveNext())
				{
					DataRow dataRow = (DataRow)enumerator.Current;
					dataRow["index"] = rowIndex;
					rowIndex = checked(rowIndex + 1);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Keys are trimmed and uppercased and the last value wins, so " stabnr " and "STABNR" name
		/// the same entry, and "Upr" is stored as "UPR".
		/// </summary>
		internal static void insDictionary(ref Dictionary<string, string> dic, string key, string val)
		{
			try
			{
				key = key.Trim().ToUpper();
				if (dic.ContainsKey(key))
				{
					dic.Remove(key);
				}
				dic.Add(key, val);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				sErr = ex.ToString();
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Fills the rename and decimal dictionaries from the exe config file and writes default
		/// entries into that file on the way. Call it before XMLToPlc, since empty dictionaries
		/// turn renaming and decimal checks off.
		/// </summary>
		internal static void loadConfig()
		{
			System.Collections.Generic.Dictionary<string, string>.Enumerator enumerator;
			Dictionary<string, string> dictionary = new Dictionary<string, string>();
			try
			{
				// No defaults are written to this section, so col holds only the configured
				// entries; the built-in mappings below are then inserted over them, and for a key
				// present in both the built-in value wins.
				modXMLToPlc.createConfigSection("renameAttribute", "original", "new", ref colRenameAttribute, dictionary);
				modXMLToPlc.insDictionary(ref colRenameAttribute, "BARNO", "BarNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "STABNR", "BarNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "PIECENO", "PieceNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "TEILENR", "PieceNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "FENSTERNR", "BarNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "WINDOWNO", "BarNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "JOB", "Job");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "ROHLAENGE", "Length");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "BARLENGTH", "Length");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "PROFILNAME", "Profile");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "PROFILENAME", "Profile");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "FARBE", "Color");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "COLOR", "Color");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "RESTELAENGE", "RestLength");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "RESTLENGTH", "RestLength");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "RESTEKENNUNG", "RestCode");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "RESTETEILENR", "RestPieceNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "BEZEICHNUNG", "Designation");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "KOMMENTAR", "Comment");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "LAUFBAHN", "Course");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "WAGENNR", "CarriageNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "FACHNR", "CaseNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "KOMMISSION", "Commission");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "LAENGE", "Length");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "ANGEHRUNG", "AngleOnCut");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "ABGEHRUNG", "AngleOffCut");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "STAHLANWAHL", "Steel");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "STAHLNR", "SteelNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "STAHLLAENGE", "SteelLength");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "WKZ", "ToolNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "BNR", "TNo");
				modXMLToPlc.insDictionary(ref colRenameAttribute, "Upr", "Macro");
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			try
			{
				// These defaults are written to the config file only where an entry of that name
				// is missing, so values already configured win over them.
				dictionary.Clear();
				dictionary.Add("XPos", "=");
				dictionary.Add("YPos", "=");
				dictionary.Add("ZPos", "=");
				dictionary.Add("Length", "*");
				dictionary.Add("Laenge", "*");
				dictionary.Add("Gehrung", "off");
				dictionary.Add("Angle", "off");
				dictionary.Add("Hoehe", "off");
				dictionary.Add("Height", "off");
				dictionary.Add("Tiefe", "off");
				dictionary.Add("Depth", "off");
				// Reads the section back into colDecimal with upper-case keys, e.g. "Length" → "*"
				// is stored as LENGTH → "*".
				modXMLToPlc.createConfigSection("decimalpointcheckForAttribute", "attributeName", "compareCharacter", ref colDecimal, dictionary);
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				ProjectData.ClearProjectError();
			}
			try
			{
				// Both sets are rebuilt from colDecimal on every call, so a reload drops rules
				// removed from the config file.
				colDecimalEq.Clear();
				colDecimalIn.Clear();
				enumerator = colDecimal.GetEnumerator();
				while (enumerator.MoveNext())
				{
					KeyValuePair<string, string> keyValuePair = enumerator.Current;
					bool equalMatch = false;
					bool validMark = false;
					string c = keyValuePair.Value;
					c = c.Trim();
					// "*" makes a substring rule and "=" an exact-name rule; any other mark, such
					// as "off", makes the entry inactive. With the defaults, LENGTH and LAENGE are
					// substring rules, XPOS, YPOS and ZPOS are exact rules, and the rest are
					// ignored.
					if (c == "*")
					{
						equalMatch = false;
						validMark = true;
					}
					else if (c == "=")
					{
						equalMatch = true;
						validMark = true;
					}
					else
					{
						validMark = false;
					}
					if (validMark)
					{
						if (equalMatch)
						{
							colDecimalEq.Add(keyValuePair.Key, keyValuePair.Key);
						}
						else
						{
							colDecimalIn.Add(keyValuePair.Key, keyValuePair.Key);
						}
					}
				}
			}
		    catch (Exception ex5)
			{
				ProjectData.SetProjectError(ex5);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Makes sure the section has an add element whose sKey attribute equals vKey, and creates
		/// one with the sVal attribute set to vVal when none exists. An existing element keeps its
		/// value.
		/// </summary>
		private static void addKonfigVal(XmlDocument xmlDoc, Dictionary<string, string> col, string sSection, string sKey, string vKey, string sVal, string vVal)
		{
			try
			{
				// With no value attribute name, only the key attribute is ensured, by the shorter
				// overload.
				if (Operators.CompareString(sVal, "", false) == 0)
				{
					modXMLToPlc.addKonfigVal(xmlDoc, col, sSection, sKey, vKey);
					return;
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			try
			{
				// The XPath matches the attribute value exactly, e.g. /add[@attributeName='XPos'],
				// so an entry written in a different case counts as missing and a new element is
				// added.
				if (xmlDoc.SelectSingleNode(string.Concat(new string[]
				{
					"//configuration/appSettings/appConfig/",
					sSection,
					"/add[@",
					sKey,
					"='",
					vKey,
					"']"
				})) == null)
				{
					XmlElement xmlElement = xmlDoc.CreateElement("add");
					xmlElement.SetAttribute(sKey, vKey);
					xmlElement.SetAttribute(sVal, vVal);
					xmlDoc.SelectSingleNode("//configuration/appSettings/appConfig/" + sSection).AppendChild(xmlElement);
				} else {
					vVal = "";
					vVal = xmlDoc.SelectSingleNode(string.Concat(new string[]
					{
						"//configuration/appSettings/appConfig/",
						sSection,
						"/add[@",
						sKey,
						"='",
						vKey,
						"']"
					})).Attributes[sVal].Value;
				}
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Appends &lt;add sKey="vKey"/&gt; to the section unless an element with that key already
		/// exists.
		/// </summary>
		private static void addKonfigVal(XmlDocument xmlDoc, Dictionary<string, string> col, string sSection, string sKey, string vKey)
		{
			try
			{
				if (xmlDoc.SelectSingleNode(string.Concat(new string[]
				{
					"//configuration/appSettings/appConfig/",
					sSection,
					"/add[@",
					sKey,
					"='",
					vKey,
					"']"
				})) == null)
				{
					XmlElement xmlElement = xmlDoc.CreateElement("add");
					xmlElement.SetAttribute(sKey, vKey);
					xmlDoc.SelectSingleNode("//configuration/appSettings/appConfig/" + sSection).AppendChild(xmlElement);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Ensures the configuration/appSettings/appConfig/&lt;sSection&gt; path exists in the exe
		/// config file and adds the colInsert defaults where missing. It then rebuilds col from
		/// every add element and saves the file.
		/// </summary>
		private static void createConfigSection(string sSection, string sKey, string sVal, ref Dictionary<string, string> col, Dictionary<string, string> colInsert)
		{
			string configFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;
			try
			{
				// col is replaced rather than cleared, so entries from earlier calls are
				// discarded.
				col = new Dictionary<string, string>();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			try
			{
				// The path from the configuration API replaces the AppDomain path when it can be
				// resolved.
				Configuration configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
				configFile = configuration.FilePath;
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				ProjectData.ClearProjectError();
			}
			try
			{
				XmlDocument xmlDocument = new XmlDocument();
				xmlDocument.XmlResolver = null;
				// When the file does not exist yet, the document starts empty and the nodes below
				// build it up from scratch.
				if (File.Exists(configFile))
				{
					xmlDocument.Load(configFile);
				}
				if (xmlDocument.SelectSingleNode("//configuration") == null)
				{
					XmlElement xmlElement = xmlDocument.CreateElement("configuration");
					xmlDocument.AppendChild(xmlElement);
				}
				if (xmlDocument.SelectSingleNode("//configuration/appSettings") == null)
				{
					XmlElement xmlElement = xmlDocument.CreateElement("appSettings");
					xmlDocument.SelectSingleNode("//configuration").AppendChild(xmlElement);
				}
				if (xmlDocument.SelectSingleNode("//configuration/appSettings/appConfig") == null)
				{
					XmlElement xmlElement = xmlDocument.CreateElement("appConfig");
					xmlDocument.SelectSingleNode("//configuration/appSettings").AppendChild(xmlElement);
				}
				if (xmlDocument.SelectSingleNode("//configuration/appSettings/appConfig/" + sSection) == null)
				{
					XmlElement xmlElement = xmlDocument.CreateElement(sSection);
					xmlDocument.SelectSingleNode("//configuration/appSettings/appConfig").AppendChild(xmlElement);
				}
				// Defaults are written before the read loop, so missing defaults end up in col
				// alongside the configured entries.
				if (colInsert.Count > 0)
				{
					System.Collections.Generic.Dictionary<string, string>.Enumerator enumerator = colInsert.GetEnumerator();
					try
					{
						while (enumerator.MoveNext())
						{
							System.Collections.Generic.KeyValuePair<string, string> keyValuePair = enumerator.Current;
							try
							{
								string sKey2 = keyValuePair.Key;
								string vVal = keyValuePair.Value;
								modXMLToPlc.addKonfigVal(xmlDocument, col, sSection, sKey, sKey2, sVal, vVal);
							}
							catch (Exception ex5)
							{
								ProjectData.SetProjectError(ex5);
								ProjectData.ClearProjectError();
							}
						}
					}
					finally
					{
                        enumerator.Dispose();
					}
				}
				string sKey3 = "";
				string vVal2 = "";
				// Ensures an add element with an empty key exists. The read loop skips entries
				// whose key is empty, so it never reaches col.
				modXMLToPlc.addKonfigVal(xmlDocument, col, sSection, sKey, sKey3, sVal, vVal2);
				try
				{
					System.Collections.IEnumerator enumerator2 = null;
					try
					{
						enumerator2 = xmlDocument.SelectNodes("//configuration/appSettings/appConfig/" + sSection + "/add").GetEnumerator();
						while (enumerator2.MoveNext())
						{
							XmlElement xmlElement = (XmlElement)enumerator2.Current;
							try
							{
								if (xmlElement.Attributes.GetNamedItem(sKey) != null)
								{
									if (Operators.CompareString(sVal, "", false) == 0 || xmlElement.Attributes.GetNamedItem(sVal) != null)
									{
										// Keys are uppercased and trimmed, and a later element
										// with the same key replaces an earlier one.
										sKey3 = xmlElement.Attributes[sKey].Value;
										sKey3 = sKey3.ToUpper().Trim();
										if (Operators.CompareString(sVal, "", false) != 0)
										{
											vVal2 = xmlElement.Attributes[sVal].Value;
											if (Operators.CompareString(sKey3, "", false) != 0)
											{
												if (col.ContainsKey(sKey3))
												{
													col.Remove(sKey3);
												}
												col.Add(sKey3, vVal2);
											}
										} else if (Operators.CompareString(sKey3, "", false) != 0) {
											if (col.ContainsKey(sKey3))
											{
												col.Remove(sKey3);
											}
											col.Add(sKey3, sKey3);
										}
									}
								}
							}
							catch (Exception ex7)
							{
								ProjectData.SetProjectError(ex7);
								ProjectData.ClearProjectError();
							}
						}
					}
					finally
					{
						if (enumerator2 is IDisposable) 
							(enumerator2 as IDisposable).Dispose();
					}
				}
				catch (Exception ex11)
				{
					ProjectData.SetProjectError(ex11);
					ProjectData.ClearProjectError();
				}
				// The config file is rewritten on every call, so defaults added here persist for
				// the next start.
				xmlDocument.Save(configFile);
				ConfigurationManager.RefreshSection("appconfig/" + sSection);
			}
			catch (Exception ex9)
			{
				ProjectData.SetProjectError(ex9);
				ProjectData.ClearProjectError();
			}
		}
	}
}
