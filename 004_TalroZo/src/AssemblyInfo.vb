' The tests reach the Friend migrations of the student menu access.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("TalroZo.Tests")>
