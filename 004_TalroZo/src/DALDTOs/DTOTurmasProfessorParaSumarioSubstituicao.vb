Namespace DALDTOs
    ''' <summary>
    ''' A class of a teacher, or a group of classes taught together (joint lessons), offered when choosing the class of a
    ''' substitution summary: their ids, their names ("year class", joined by ", ") and the school.
    ''' </summary>
    Public Class DTOTurmasProfessorParaSumarioSubstituicao
        Public Property PK_Turma As Integer
        Public Property PKsTurmas As New List(Of Integer)
        Public Property Designacao As String = ""
        Public Property NomeAgrupamento As String = ""
        Public Property NomeAnoAbreviado As String = ""
        Public ReadOnly Property Conjunta As Boolean
            Get
                Return PKsTurmas.Count > 1
            End Get
        End Property

        Public Sub New()
        End Sub

        Public Sub New(pkTurma As Integer, designacao As String, nomeAgrupamento As String, nomeAnoAbreviado As String)
            Me.PK_Turma = pkTurma
            Me.NomeAgrupamento = nomeAgrupamento
            Me.NomeAnoAbreviado = nomeAnoAbreviado
            PKsTurmas.Add(pkTurma)
            Me.Designacao = NomeComAno(designacao, nomeAnoAbreviado)
        End Sub

        Public Sub AddTurma(pkTurma As Integer)
            If Not PKsTurmas.Contains(pkTurma) Then PKsTurmas.Add(pkTurma)
        End Sub

        Public Sub AddDesignacao(designacao As String, nomeAnoAbreviado As String)
            Dim nome = NomeComAno(designacao, nomeAnoAbreviado)
            If String.IsNullOrEmpty(Me.Designacao) Then
                Me.Designacao = nome
            Else
                Me.Designacao &= ", " & nome
            End If
        End Sub

        Private Shared Function NomeComAno(designacao As String, nomeAnoAbreviado As String) As String
            Return (If(nomeAnoAbreviado, "") & " " & If(designacao, "")).Trim()
        End Function
    End Class
End Namespace
