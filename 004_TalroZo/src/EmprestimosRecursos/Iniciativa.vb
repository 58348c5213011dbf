' Single member valued 1; 0, the default, is not a member.
Namespace EmprestimosRecursos
    Public Enum Iniciativa
        EscolaDigitalKit = 1
    End Enum
End Namespace
