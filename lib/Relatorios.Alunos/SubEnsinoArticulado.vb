Namespace SubEnsinoArticulado
    ''' <summary>
    ''' The part of the form about the articulated artistic teaching.
    ''' </summary>
    Public Class Formula
    End Class
End Namespace
