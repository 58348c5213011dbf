' Lists three service kinds, numbered implicitly 0, 1 and 2 in declaration order.
Namespace ReagendarAulas
Public Enum TipoDeServico
    Aula
    Cargo
    Apoio
End Enum
End Namespace
