Namespace Global.Utils.Horario

    ''' <summary>A lesson period and its start and end, compared by value (HorarioView lists distinct periods).</summary>
    Public Class kl(Of T1, T2, T3)

        Public ReadOnly Property Tempo As T1
        Public ReadOnly Property hInicio As T2
        Public ReadOnly Property hTermo As T3

        Public Sub New(tempo As T1, hInicio As T2, hTermo As T3)
            Me.Tempo = tempo
            Me.hInicio = hInicio
            Me.hTermo = hTermo
        End Sub

        ''' <summary>
        ''' Two periods are equal only when both are this same generic type and all three values
        ''' match. Object.Equals treats two Nothing values as equal.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, kl(Of T1, T2, T3))
            Return o IsNot Nothing AndAlso Object.Equals(Tempo, o.Tempo) AndAlso Object.Equals(hInicio, o.hInicio) AndAlso Object.Equals(hTermo, o.hTermo)
        End Function

        ''' <summary>
        ''' Hashes the same three values through a Tuple, so equal periods always give equal hashes,
        ''' as distinct lists and dictionaries require.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Tuple.Create(Tempo, hInicio, hTermo).GetHashCode()
        End Function

    End Class

End Namespace
