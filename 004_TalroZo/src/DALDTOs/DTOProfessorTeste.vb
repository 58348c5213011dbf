' Holds one teacher's evaluation: its key, date, assessment-type key, class, subject and
' option-group keys, and the grade rows that belong to it. The constructor copies its arguments
' into the properties and does nothing else.
Namespace DALDTOs
    Public Class DTOProfessorTeste
        Public Property PK_ProfessorTeste As Integer
        Public Property PK_Disciplina As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        Public Property PK_Turma As Integer
        Public Property Data As Date
        Public Property FK_TipoAvaliacao As Integer
        Public Property Notas As List(Of DTOProfessorTesteNota)

        ''' <summary>
        ''' The class, subject and option-group keys come after the grade list, in a different order
        ''' from the properties. Callers must pass them in this order. The turno argument is not
        ''' kept in any property. Notas keeps the caller's list object itself.
        ''' </summary>
        Public Sub New(_pkProfessorTeste As Integer, _data As Date, _fkTipoAvaliacao As Integer, _notas As List(Of DTOProfessorTesteNota), pkTurma As Integer, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, turno As Integer)
            Me.PK_ProfessorTeste = _pkProfessorTeste
            Me.PK_Disciplina = pkDisciplina
            Me.PK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar
            Me.PK_Turma = pkTurma
            Me.Data = _data
            Me.FK_TipoAvaliacao = _fkTipoAvaliacao
            Me.Notas = _notas
        End Sub
    End Class
End Namespace
