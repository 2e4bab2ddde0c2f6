' The tests reach the part's Friend forms and modules.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("projNetProd.Tests")>
