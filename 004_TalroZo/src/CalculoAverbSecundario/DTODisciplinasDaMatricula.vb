' Carries one discipline as recorded on an enrolment: the DTODisciplina key, a situation code, the
' Nota3P grade string, an exam grade, and the external-exam and complement flags.
Namespace CalculoAverbSecundario
    Public Class DTODisciplinasDaMatricula

        Public Property Disciplina As DTODisciplina

        Public Property IDSituacao As Integer

        Public Property Nota3P As String

        Public Property NotaExame As Integer

        Public Property NotaExameExterno As Boolean

        Public Property Complemento As Boolean

        Public Property Averbamento As Averbamentos

        Public Property ID_LMN As Integer

        ''' <summary>
        ''' Builds the DTODisciplina key from the three leading identifiers. Averbamento is not
        ''' assigned and keeps its default until set.
        ''' </summary>
        Public Sub New(IDDisciplina As Integer, IDGrupo As Integer, IDTipo As Integer, IDSituacao As Integer, Nota3P As String, NotaExame As Integer, NotaExameExterno As Boolean, Complemento As Boolean, idLMN As Integer)
            Me.Disciplina = New DTODisciplina(IDDisciplina, IDGrupo, IDTipo)
            Me.NotaExameExterno = NotaExameExterno
            Me.IDSituacao = IDSituacao
            Me.Nota3P = Nota3P
            Me.NotaExame = NotaExame
            Me.Complemento = Complemento
            Me.ID_LMN = idLMN
        End Sub

    End Class
End Namespace
