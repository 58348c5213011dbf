Namespace WSUtilities
    ''' <summary>
    ''' The base of the services the web application publishes as ASMX web services (the host is not in the first
    ''' commit): an ordinary System.Web.Services.WebService, whose context, session and user the services reach.
    ''' </summary>
    Public Class cWebServices
        Inherits System.Web.Services.WebService
    End Class
End Namespace
