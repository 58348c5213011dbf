Namespace DALDTOs
''' <summary>
''' Uma DTO para as disciplinas de um horario incluindo as dos modulos...
''' É preciso a sigla das disciplinas e os modulos que tenham disciplinas
''' </summary>
''' <remarks></remarks>
Public Class DTOHorarioDisciplinasModulos
    Inherits DTOHorarioDisciplina

    Public Property IsModulo As Boolean

    ''' <summary>
    ''' The parameterless base constructor runs first, then the inherited fields are set. IsModulo
    ''' marks entries that come from modules.
    ''' </summary>
    Public Sub New(Activa As Boolean, fk_Turma As Integer, fk_Disciplina As Integer, nomeReduzido As String, nomeExtenso As String, fk_GrupoOpcaoDisciplinar As Integer, numero As Integer, pk_OfertaTurno As Integer, pk_MatrizCurricular As Integer, sigla As String, isModulo As Boolean)
        Me.Activa = Activa
        Me.FK_Turma = fk_Turma
        Me.FK_Disciplina = fk_Disciplina
        Me.NomeReduzido = nomeReduzido
        Me.NomeExtenso = nomeExtenso
        Me.FK_GrupoOpcaoDisciplinar = fk_GrupoOpcaoDisciplinar
        Me.Numero = numero
        Me.Pk_OfertaTurno = pk_OfertaTurno
        Me.Pk_MatrizCurricular = pk_MatrizCurricular
        Me.Sigla = sigla
        Me.IsModulo = isModulo
    End Sub


End Class
End Namespace
