' The test project reaches the form's controls and the modules, which are Friend.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("DatenbankEditor.Tests")>
