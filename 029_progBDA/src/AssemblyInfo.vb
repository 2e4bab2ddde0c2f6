' My.Application.Info.Title names the program's event log source (ProjNetMain clsLogdatei, modException).
<Assembly: System.Reflection.AssemblyTitle("progBDA")>
