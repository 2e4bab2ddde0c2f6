' The tests look at the state of the drawing the control holds.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("projProfilDXFVisu.Tests")>
