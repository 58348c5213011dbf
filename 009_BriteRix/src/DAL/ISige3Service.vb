Namespace DAL
    Public Interface ISige3Service

    End Interface
End Namespace
