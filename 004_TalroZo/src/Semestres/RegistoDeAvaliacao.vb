Namespace Semestres
    ''' <summary>
    ''' A subject's grade record of a semester class: the record of the term classes (qualification data, enrolment
    ''' line and grade line), as the semester grade sheet and the grade-change log use it.
    ''' </summary>
    Public Class RegistoDeAvaliacao
        Inherits Global.TalroZo.RegistoDeAvaliacao

        Sub New(ByVal Formacao As String, ByVal Disciplina As String, ByVal GrupoDisciplina As String, ByVal Hab10Ano As String, ByVal Hab11Ano As String, ByVal Hab12Ano As String,
                ByVal HabCIF As String, ByVal HabExame As String, ByVal HabNotaFinal As String, ByVal IDHabilitacao As Integer, ByVal IDDisciplina As Integer, ByVal IDGrupo As Integer,
                ByVal IDTipo As Integer, ByVal DisciplinaSujeitaExame As Boolean, ByVal IDHabDisciplina As Integer)
            MyBase.New(Formacao, Disciplina, GrupoDisciplina, Hab10Ano, Hab11Ano, Hab12Ano, HabCIF, HabExame, HabNotaFinal, IDHabilitacao, IDDisciplina, IDGrupo, IDTipo, DisciplinaSujeitaExame, IDHabDisciplina)
        End Sub

        ''' <summary>The record of a subject graded by moments (its grades go in Avaliacoes).</summary>
        Sub New(ByVal Formacao As String, ByVal Disciplina As String, ByVal GrupoDisciplina As String, ByVal CIF As String, ByVal Exame As String, ByVal Final As String,
                ByVal Averbamento As Integer, ByVal IDHabilitacao As Integer, ByVal IDDisciplina As Integer, ByVal IDGrupo As Integer, ByVal IDTipo As Integer,
                ByVal IDLinhaMatricula As Integer, ByVal IDLinhaMatriculaNota As Integer, ByVal IDSituacao As Integer, ByVal NotaExameInterna As Integer,
                ByVal NotaExameExterna As Integer, ByVal DisciplinaSujeitaExame As Boolean, ByVal DisciplinaEnsArticulado As Boolean)
            MyBase.New(Formacao, Disciplina, GrupoDisciplina, CIF, Exame, Final, Averbamento, IDHabilitacao, IDDisciplina, IDGrupo, IDTipo, IDLinhaMatricula,
                       IDLinhaMatriculaNota, IDSituacao, NotaExameInterna, NotaExameExterna, DisciplinaSujeitaExame, DisciplinaEnsArticulado)
        End Sub
    End Class
End Namespace
