' The test project reaches the Friend core (user list, log, resources) of this part.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ProjNetMain.Tests")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("progNetMS.Tests")>
