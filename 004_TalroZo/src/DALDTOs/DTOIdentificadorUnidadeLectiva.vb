Namespace DALDTOs

''' <summary>
''' One teaching unit of a teacher's header list: a single class/subject/shift, or a set of them
''' (a joint-lesson group, Grupo &gt; 0; a set implied by holding every shift, IsTT or Grupo &lt; 0).
''' </summary>
Public Class DTOIdentificadorUnidadeLectiva

        Public Property Detalhes As New List(Of DTOIdentificadoresDetalhadosUnidadeLectiva)

        Public Property Grupo As Integer

        ''' <summary>The teacher holds every shift of the subject in the class.</summary>
        Public Property IsTT As Boolean

        Public Sub AddDetails(detalhe As DTOIdentificadoresDetalhadosUnidadeLectiva)
            Detalhes.Add(detalhe)
        End Sub

        ''' <summary>The unit covers more than one class/shift pair.</summary>
        Public ReadOnly Property IsTurmaConjunta As Boolean
            Get
                Return Detalhes.Count > 1
            End Get
        End Property

        ''' <summary>The set is not a stored joint-lesson group but follows from holding every shift.</summary>
        Public ReadOnly Property IsConjuntoSubentedido As Boolean
            Get
                Return IsTT OrElse Grupo < 0
            End Get
        End Property

        ''' <summary>The class of the first detail, 0 without details.</summary>
        Public ReadOnly Property PkTurma As Integer
            Get
                Return If(Detalhes.Count > 0, Detalhes(0).PK_Turma, 0)
            End Get
        End Property

        ''' <summary>
        ''' The subject names of the details, each once, joined by " / ". A single shift of a subject
        ''' split in shifts gets " - Turno N".
        ''' </summary>
        Public ReadOnly Property TextoApresentar As String
            Get
                If Detalhes.Count = 0 Then Return ""
                Dim texto = String.Join(" / ", Detalhes.Select(Function(d) d.NomeDisciplina).Distinct())
                If Detalhes.Count = 1 AndAlso Detalhes(0).TemTurnos AndAlso Detalhes(0).PK_OfertaTurno > 0 Then
                    texto &= " - Turno " & Detalhes(0).NumeroTurno
                End If
                Return texto
            End Get
        End Property

End Class
End Namespace
