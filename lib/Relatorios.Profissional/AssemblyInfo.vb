<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Relatorios.Profissional.Tests")>
