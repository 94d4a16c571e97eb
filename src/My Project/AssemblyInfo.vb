' The test project reaches the add-in's Friend members (AppState, the forms' controls).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>
