' Defines four component kinds, numbered implicitly 0 to 3; only Tecnologica and Pratica carry
' accented Description text.
Imports System.ComponentModel

Namespace EnsinoBasico
Public Enum Componente
    Sociocultural
    Cientifica
    <Description("Tecnológica")> Tecnologica
    <Description("Prática")> Pratica

End Enum
End Namespace
