' Flat record of a process: its id, the signalling and student it belongs to, plan flags, and the
' guardian approval and homologation values.
Namespace DL54
    Public Class DL54_ProcessoSimples

        Public Property Id As Integer
        Public Property IdSinalizacao As Integer
        Public Property IdAluno As Integer

        Public Property RTP As Boolean 'checkBox FALSE
        Public Property NSE As Boolean 'checkBox FALSE
        Public Property PEI As Boolean 'checkBox FALSE
        Public Property PIT As Boolean 'checkBox FALSE
        ''' <summary>
        ''' Nothing means no decision is recorded, which is distinct from False.
        ''' </summary>
        Public Property RTPAprovadoPorEE As Nullable(Of Boolean)
        ''' <summary>
        ''' Nothing when no date is recorded.
        ''' </summary>
        Public Property Homologacao As Nullable(Of Date)
        Public Property RTP_ReduzTurma As Boolean

    End Class
End Namespace
