' The test project reaches the Friend forms and modules of this part.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("projNetBDA.Tests")>
