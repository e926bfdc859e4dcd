' The tests drive the installer window through its own controls and handlers.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>
