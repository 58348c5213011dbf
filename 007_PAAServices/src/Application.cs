/// <summary>
/// Lists the application kinds; none is first, so it is the default value.
/// </summary>
public enum Application
{
    none, paa, alunos, profissional, recorrente, efa, winga
}
