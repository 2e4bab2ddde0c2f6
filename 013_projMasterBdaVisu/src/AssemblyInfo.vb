' The test project reaches the Friend controls of the dashboard.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("projMasterBdaVisu.Tests")>
