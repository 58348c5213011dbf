''' <summary>The kinds of record a change log names as its subject.</summary>
Public Enum EnumEntidadesLog
    ' The one member callers use, in their order (no file gives a value).
    Agendas = 1
End Enum
