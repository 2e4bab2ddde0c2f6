' The test project reaches the Friend form and install state of this part.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("InstallVB6.Tests")>
