' The test projects (this part's and ListErrors', whose main form and module are built here) reach the
' Friend start-up list, settings, database jobs and event viewer of this part.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("projAutostart.Tests")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListErrors.Tests")>
