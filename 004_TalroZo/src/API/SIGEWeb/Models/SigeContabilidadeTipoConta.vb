Namespace API.SIGEWeb.Models
    Public Enum SigeContabilidadeTipoConta
        Todos
        Normal
        SIGA
    End Enum
End Namespace
