' Holds one secondary enrolment line by its keys, its pkOfertaTurno, subject and
' pkMatrizCurricular, plus the subject name; the constructor copies each argument into the
' matching property.
Namespace DALDTOs
Public Class DTOLinhaMatriculaSecundario
    Public Property pkLinhaMatricula As Integer
    Public Property pkOfertaTurno As Integer
    Public Property pkDisciplina As Integer
    Public Property pkMatrizCurricular As Integer
    Public Property nomeDisc As String

    Public Sub New(pkLinhaMatricula As Integer, pkOfertaTurno As Integer, pkDisciplina As Integer, pkMatrizCurricular As Integer, nomeDisc As String)
        _pkLinhaMatricula = pkLinhaMatricula
        _pkOfertaTurno = pkOfertaTurno
        _pkDisciplina = pkDisciplina
        _pkMatrizCurricular = pkMatrizCurricular
        _nomeDisc = nomeDisc
    End Sub
End Class
End Namespace
