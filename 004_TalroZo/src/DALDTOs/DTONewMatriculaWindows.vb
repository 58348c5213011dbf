' Groups the inputs for creating a new enrollment: a qualification object, an enrollment object, a
' course id and name, a status text, and three Boolean flags named for years 10, 11 and 12. The
' constructor sets every value, and all properties stay publicly writable afterwards.
Namespace DALDTOs
Public Class DTONewMatriculaWindows
    Public Property Habilitacao As DTOHabilitacaoParaMatricula
    Public Property Matricula As DTOMatriculaParaMatricula
    Public Property IDCurso As Integer
    Public Property Transita10Ano As Boolean
    Public Property Transita11Ano As Boolean
    Public Property Transita12Ano As Boolean
    Public Property TextoSituacao As String
    Public Property NomeCurso As String

    ''' <summary>
    ''' VB names ignore case, so each parameter shadows the property it matches. That is why every
    ''' assignment below uses Me. to reach the property instead of the parameter.
    ''' </summary>
    Public Sub New(habilitacao As DTOHabilitacaoParaMatricula, matricula As DTOMatriculaParaMatricula, idCurso As Integer, transita10ano As Boolean, transita11ano As Boolean, transita12ano As Boolean, textoSituacao As String, NomeCurso As String)
        Me.NomeCurso = NomeCurso
        Me.TextoSituacao = textoSituacao
        Me.Habilitacao = habilitacao
        Me.Matricula = matricula
        Me.IDCurso = idCurso
        Me.Transita10Ano = transita10ano
        Me.Transita11Ano = transita11ano
        Me.Transita12Ano = transita12ano
    End Sub

End Class
End Namespace
