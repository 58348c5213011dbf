''' <summary>
''' Names four request error kinds with explicit integer values 0 through 3.
''' </summary>
Public Enum ErrorType
    RequestTimeOut = 0
    RequestInternalServerError = 1
    RequestForbidden = 2
    RequestNotfound = 3
End Enum
