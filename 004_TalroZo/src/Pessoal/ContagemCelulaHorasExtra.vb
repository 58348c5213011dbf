Namespace Pessoal
''' <summary>
''' Sixteen public counters, all starting at zero. Nothing here rejects negative values, so callers
''' may store any Integer.
''' </summary>
Public Class ContagemCelulaHorasExtra

    ''' <summary>
    ''' 1D
    ''' </summary>
    Public H1D_L As Integer = 0

    ''' <summary>
    ''' 2D
    ''' </summary>
    Public H2D_L As Integer = 0

    ''' <summary>
    ''' 1N
    ''' </summary>
    Public H1N_L As Integer = 0

    ''' <summary>
    ''' 2N
    ''' </summary>
    Public H2N_L As Integer = 0

    ''' <summary>
    ''' 1D (Ótimos)
    ''' </summary>
    Public H1D_LR As Integer = 0

    ''' <summary>
    ''' 2D (Ótimos)
    ''' </summary>
    Public H2D_LR As Integer = 0

    ''' <summary>
    ''' 1N (Ótimos)
    ''' </summary>
    Public H1N_LR As Integer = 0

    ''' <summary>
    ''' 2N (Ótimos)
    ''' </summary>
    Public H2N_LR As Integer = 0

    ''' <summary>
    ''' 1D
    ''' </summary>
    Public H1D As Integer = 0

    ''' <summary>
    ''' 2D
    ''' </summary>
    Public H2D As Integer = 0

    ''' <summary>
    ''' 1N
    ''' </summary>
    Public H1N As Integer = 0

    ''' <summary>
    ''' 2N
    ''' </summary>
    Public H2N As Integer = 0


    ''' <summary>
    ''' 1D (Ano anterior)
    ''' </summary>
    Public H1D_AA As Integer = 0

    ''' <summary>
    ''' 2D (Ano anterior)
    ''' </summary>
    Public H2D_AA As Integer = 0

    ''' <summary>
    ''' 1N (Ano anterior)
    ''' </summary>
    Public H1N_AA As Integer = 0

    ''' <summary>
    ''' 2N (Ano anterior)
    ''' </summary>
    Public H2N_AA As Integer = 0

    ''' <summary>
    ''' True when at least one of the sixteen counters is above zero. When all are zero or negative
    ''' it returns False.
    ''' </summary>
    Public Function TemHoras() As Boolean

        ' Each field is tested on its own, so a negative count never cancels a positive one.
        ' OrElse stops at the first positive field.
        If (H1D_L > 0) OrElse (H2D_L > 0) OrElse
             (H1N_L > 0) OrElse (H2N_L > 0) OrElse
             (H1D_LR > 0) OrElse (H2D_LR > 0) OrElse
             (H1N_LR > 0) OrElse (H2N_LR > 0) OrElse
             (H1D > 0) OrElse (H2D > 0) OrElse
             (H1N > 0) OrElse (H2N > 0) OrElse
             (H1D_AA > 0) OrElse (H2D_AA > 0) OrElse
             (H1N_AA > 0) OrElse (H2N_AA > 0) Then
            Return True
        End If
        Return False
    End Function

End Class
End Namespace
