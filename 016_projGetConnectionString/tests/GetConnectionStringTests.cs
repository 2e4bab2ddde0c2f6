/*
 * Calls getDBConnString on the COM object and steers its dialogs with a WinForms timer on the test
 * thread. Every 50 ms the tick checks the open forms. A Data Link form gets the given data source
 * and OK; a message box has its text recorded through a private field and is closed. One test
 * expects a new string built from the data source. The other expects the old string back and one
 * error when the chosen database is missing.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace projGetConnectionString.Tests
{
	public class GetConnectionStringTests
	{
		/// <summary>
		/// The machine folder five levels above the test output; it holds System/prog.mdb.
		/// </summary>
		static readonly string Machine = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "machine"));

		/// <summary>
		/// Calls getDBConnString on the object its callers make by ProgId; the Data Link dialog gets dataSource and OK, message boxes are
		/// recorded and closed.
		/// </summary>
		static string Run(string connect, string dataSource, List<string> messages)
		{
			var cls = Microsoft.VisualBasic.Interaction.CreateObject("projGetConnectionString.clsGetConnectionString");
			using (var t = new Timer { Interval = 50 })
			{
				t.Tick += (s, e) =>
				{
					foreach (Form f in Application.OpenForms)
					{
						var link = f as MSDASC.DataLinkForm;
						if (link != null) { link.DataSource = dataSource; link.DialogResult = DialogResult.OK; break; }
						// The message box is matched by its type name and read through the private
						// field msgbox_text, so this depends on that form's internals.
						if (f.GetType().Name == "MessageBoxForm")
						{
							messages.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f));
							f.Close();
							break;
						}
					}
				};
				t.Start();
				// Called by reflection because the object is only typed as object here. The call
				// blocks while its dialogs are open, and the timer on this same thread answers
				// them.
				return (string)cls.GetType().GetMethod("getDBConnString").Invoke(cls, new object[] { connect });
			}
		}

		[Fact]
		public void NewConnection_ReturnsTheStringOnceItOpens()
		{
			var messages = new List<string>();
			string db = Path.Combine(Machine, "System", "prog.mdb");

			// An empty string asks for a new connection rather than an edit.
			string result = Run("", db, messages);

			Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + db + ";Persist Security Info=False", result);
			Assert.Empty(messages);
		}

		[Fact]
		public void EditedConnection_ThatDoesNotOpen_GivesBackTheOldString()
		{
			var messages = new List<string>();
			string old = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(Machine, "System", "prog.mdb");

			string result = Run(old, Path.Combine(Machine, "System", "missing.mdb"), messages);

			Assert.Equal(old, result);
			// Exactly one message is expected for the failed open.
			Assert.Single(messages);
			Assert.StartsWith("Error build connectionstring: ", messages[0]);
		}
	}
}
