' My.Application.Info.Title names the program's event log source (ProjNetMain clsLogdatei) and its error reports.
<Assembly: System.Reflection.AssemblyTitle("progNetMS")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("progNetMS.Tests")>
