''' <summary>
''' Supplies five feature flags through shared accessors that each call GetConfig, which returns one
''' of two preset Config instances depending on a lazily initialised nullable flag. The
''' certification preset has all five flags True, while the default preset leaves them all False.
''' Nothing in this class sets the flag True, so the default preset is what callers get. The
''' instances are shared, so changing a property on the returned Config affects every later read.
''' </summary>
Public Class AGSE_Manager

    ''' <summary>
    ''' Nothing means not yet initialised. Init turns it into False on first use.
    ''' </summary>
    Private Shared _usaCertificacao2026 As Boolean? = Nothing

    Private Shared _configDefault As New Config
    Private Shared _configCertificacao As New Config With {.BloquearPautas = True, .BloquearSumariosFuturo = True, .HorarioObrigatorio = True, .NifDocenteObrigatorio = True, .ValidarTextoSumarios = True}

    Private Shared Sub Init()
        If Not _usaCertificacao2026.HasValue Then
            _usaCertificacao2026 = False
        End If
    End Sub

    Public Shared Function GetConfig() As Config
        Init()
        ' Reading .Value cannot fail here because Init has just guaranteed the flag has a value.
        If Not _usaCertificacao2026.Value Then
            Return _configDefault
        Else
            Return _configCertificacao
        End If
    End Function

    Public Shared Function BloquearPautas() As Boolean
        Return GetConfig.BloquearPautas
    End Function

    Public Shared Function HorarioObrigatorio() As Boolean
        Return GetConfig.HorarioObrigatorio
    End Function

    Public Shared Function BloquearSumariosFuturo() As Boolean
        Return GetConfig.BloquearSumariosFuturo
    End Function

    Public Shared Function NifDocenteObrigatorio() As Boolean
        Return GetConfig.NifDocenteObrigatorio
    End Function

    Public Shared Function ValidarTextoSumarios() As Boolean
        Return GetConfig.ValidarTextoSumarios
    End Function

    Public Class Config

        Property HorarioObrigatorio As Boolean
        Property BloquearPautas As Boolean
        Property BloquearSumariosFuturo As Boolean
        Property NifDocenteObrigatorio As Boolean
        Property ValidarTextoSumarios As Boolean

        ''' <summary>
        ''' Returns the same fixed message whichever preset the instance is.
        ''' </summary>
        Public Function GetTextoBloqueioConfiguracoes() As String
            Return "Descontinuado por indicação da AGSE"
        End Function

    End Class

End Class
