' The tests look at the viewers the control holds.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("projNetSlide.Tests")>
