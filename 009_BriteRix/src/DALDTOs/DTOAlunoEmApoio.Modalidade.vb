Namespace DALDTOs
    Partial Public Class DTOAlunoEmApoio
        ''' <summary>The teaching modality the support belongs to (the caller's modality value).</summary>
        Public Property ModalidadeEnsino As Integer

        ''' <summary>As the sixteen-argument constructor, with the support's type, its end and the teaching modality.</summary>
        Public Sub New(PKAlunoEmApoio As Integer, Processo As Integer, FKAluno As Integer, NomeAluno As String, FKProfessor As Integer,
                       FKDisciplina As Integer, Disciplina As String, Grupo As String, Frequenta As Boolean, Escola As String,
                       FKTurma As Integer, Turma As String, FKMatricula As Integer, FKLinhaMatricula As Integer, dataEntrada As String,
                       numMatricula As Integer, fkTipoApoio As Integer, dataDeTermo As Date?, modalidadeEnsino As Integer)
            Me.New(PKAlunoEmApoio, Processo, FKAluno, NomeAluno, FKProfessor, FKDisciplina, Disciplina, Grupo, Frequenta, Escola, FKTurma, Turma,
                   FKMatricula, FKLinhaMatricula, dataEntrada, numMatricula)
            Me.FK_TipoApoio = fkTipoApoio
            Me.DataDeTermo = dataDeTermo
            Me.ModalidadeEnsino = modalidadeEnsino
        End Sub
    End Class
End Namespace
