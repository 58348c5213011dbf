' The tests reach the reports' items (Friend) and Utils.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Relatorios.PAA.Tests")>
