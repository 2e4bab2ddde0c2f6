' The test project reaches the forms' controls, the datasets and the modules, which are Friend.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Datensatzgenerator.Tests")>
