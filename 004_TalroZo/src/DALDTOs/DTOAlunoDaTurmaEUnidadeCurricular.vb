' Holds the same nineteen student, enrolment and subject-situation values as
' DTOAlunoDaTurmaEDisciplinaModulo, with the same constructor order, but names the module flag
' IsModulo instead of EModulo. No value is checked or converted, so the dates stay strings and any
' defaults come only from the caller.
Namespace DALDTOs
    Public Class DTOAlunoDaTurmaEUnidadeCurricular
        Public Property PK_Aluno As Integer
        Public Property NomeAluno As String
        Public Property FK_Matricula As Integer
        Public Property Processo As Integer
        Public Property Ordem As Integer
        Public Property FK_Situacao As Integer
        Public Property DescricaoSituacao As String
        Public Property TransitaDeAno As Boolean
        Public Property FK_LinhaMatricula As Integer
        Public Property FK_Turma As Integer
        Public Property FK_SituacaoDisciplina As Integer
        Public Property DescricaoSituacaoDisciplina As String
        Public Property DataSituacaoDisciplina As String
        Public Property FK_TipoAvaliacao As Integer
        Public Property DataMatricula As String
        Public Property DataSituacao As String
        Public Property PIEF As Boolean
        Public Property NEE As Boolean
        Public Property IsModulo As Boolean

        Public Sub New(pkAluno As Integer, nomeAluno As String, fkMatricula As Integer, processo As Integer, ordem As Integer, fkSituacao As Integer, descricaoSituacao As String, transita As Boolean, fkLinhaMatricula As Integer, fkTurma As Integer, fkSituacaoDisciplina As Integer, descricaoSituacaoDisciplina As String, dataSituacaoDisciplina As String, fkTipoAvaliacao As Integer, dataMatricula As String, dataSituacao As String, pief As Boolean, nee As Boolean, isModulo As Boolean)
            ' Me. is needed on every assignment because Visual Basic names ignore case. Parameters
            ' such as nomeAluno, processo, ordem, pief, nee and isModulo hide the properties
            ' NomeAluno, Processo, Ordem, PIEF, NEE and IsModulo. Without the prefix, NomeAluno =
            ' nomeAluno would assign the parameter to itself and leave the property Nothing.
            Me.PK_Aluno = pkAluno
            Me.NomeAluno = nomeAluno
            Me.FK_Matricula = fkMatricula
            Me.Processo = processo
            Me.Ordem = ordem
            Me.FK_Situacao = fkSituacao
            Me.DescricaoSituacao = descricaoSituacao
            Me.TransitaDeAno = transita
            Me.FK_LinhaMatricula = fkLinhaMatricula
            Me.FK_Turma = fkTurma
            Me.FK_SituacaoDisciplina = fkSituacaoDisciplina
            Me.DescricaoSituacaoDisciplina = descricaoSituacaoDisciplina
            Me.DataSituacaoDisciplina = dataSituacaoDisciplina
            Me.FK_TipoAvaliacao = fkTipoAvaliacao
            Me.DataMatricula = dataMatricula
            Me.DataSituacao = dataSituacao
            Me.PIEF = pief
            Me.NEE = nee
            Me.IsModulo = isModulo
        End Sub
    End Class
End Namespace
