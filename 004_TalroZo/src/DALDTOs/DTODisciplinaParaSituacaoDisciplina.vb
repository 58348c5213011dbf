' Carries one discipline row for a student's enrolment line: the discipline's key and names, plus
' the line's situation, date, shift offer, enrolment and option-group keys. The constructor fills
' every property except NumeroTurno, which stays 0 until a caller sets it.
Namespace DALDTOs

''' <summary>
''' Dto para manter as disciplinas a apresentar na view de atribuição de situações a 
'''     disciplinas numa matrícula 
''' </summary>
''' <remarks></remarks>
Public Class DTODisciplinaParaSituacaoDisciplina

    Public Property PK_Disciplina As Integer

    Public Property Disciplina As String

    Public Property DisciplinaAbreviada As String

    Public Property PK_LinhaMatricula As Integer

    Public Property FK_Situacao As Integer

    ''' <summary>
    ''' Kept as a string, so no date parsing or validation happens here.
    ''' </summary>
    Public Property DataSituacao As String

    Public Property FK_OfertaTurno As Integer

    Public Property FK_Matricula As Integer

    Public Property FK_GrupoOpcaoDisciplinar As Integer

    Public Property NumeroTurno As Integer


    ''' <summary>
    ''' Parameter order differs from property order: disciplinaAbreviada comes last, so positional
    ''' callers must pass it after fkGrupoOpcaoDisciplinar.
    ''' </summary>
    Public Sub New(pkDisciplina As Integer, nomeDisciplina As String, pkLinhaMatricula As Integer, fkSituacao As Integer, _
                   dataDaSituacao As String, fkOfertaTurno As Integer, fkMatricula As Integer, fkGrupoOpcaoDisciplinar As Integer, _
                    disciplinaAbreviada As String)
        Me.PK_Disciplina = pkDisciplina
        Me.Disciplina = nomeDisciplina
        Me.PK_LinhaMatricula = pkLinhaMatricula
        Me.FK_Situacao = fkSituacao
        Me.DataSituacao = dataDaSituacao
        Me.FK_OfertaTurno = fkOfertaTurno
        Me.FK_Matricula = fkMatricula
        Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.DisciplinaAbreviada = disciplinaAbreviada
    End Sub

End Class
End Namespace
