' Lists the three training components, each with a Portuguese display label in its Description
' attribute.
Imports System.ComponentModel

Namespace Acores.Profissionalizante
Public Class Enums

    Public Enum Componentes
        <Description("Formação para a Integração")> Integracao
        <Description("Formação Base")> Base
        <Description("Formação Tecnológica")> Tecnologica
    End Enum

End Class
End Namespace
