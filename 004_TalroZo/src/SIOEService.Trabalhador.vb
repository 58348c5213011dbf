Partial Public Class SIOEService

    ''' <summary>
    ''' The worker's tax number as SIOE receives it: a Portuguese number (9 digits) as it is; the
    ''' number of a foreign worker without one preceded by the country's code (e.g. "ES12345678Z"),
    ''' which the integer NIF field of the file then refuses; "" when there is none.
    ''' </summary>
    Public Shared Function GetNIF(nif As String, siglaNacionalidade As String) As String
        Dim numero As String = Trim(If(nif, ""))
        If numero = "" Then Return ""
        If numero.Length = 9 AndAlso numero.All(AddressOf Char.IsDigit) Then Return numero
        Dim sigla As String = Trim(If(siglaNacionalidade, "")).ToUpperInvariant()
        If sigla = "" OrElse sigla = "PT" Then Return numero
        Return sigla & numero
    End Function

    ''' <summary>
    ''' Whether a worker is a specialised technician: teaching staff of the recruitment group
    ''' "Técnicos Especializados" (997).
    ''' </summary>
    Public Shared Function IsTecnicoEspecializado(isDocente As Boolean, codigoGrupo As String, codigoME As Integer) As Boolean
        Return isDocente AndAlso Trim(If(codigoGrupo, "")) = CStr(CInt(GrupoDisciplinar.TecnicoEspecializados))
    End Function

End Class
