<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>
