' The project writes no assembly attributes of its own (GenerateAssemblyInfo is off), so the
' test project's access to Friend members is granted here.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("LordeTra.Tests")>
