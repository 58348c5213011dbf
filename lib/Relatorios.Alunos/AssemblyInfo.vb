<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Relatorios.Alunos.Tests")>
