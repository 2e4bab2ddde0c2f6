' The test project reaches the Friend controls and folders of this part.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListJobs.Tests")>
