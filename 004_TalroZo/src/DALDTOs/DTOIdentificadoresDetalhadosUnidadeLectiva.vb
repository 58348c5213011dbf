Imports MilaLia.Core.Shared

Namespace DALDTOs

''' <summary>
''' One class/subject/shift pair of a teaching unit (DTOIdentificadorUnidadeLectiva).
''' TemTurnos tells whether the subject is split in shifts in that class.
''' </summary>
Public Class DTOIdentificadoresDetalhadosUnidadeLectiva

        ''' <summary>
        ''' Copies each argument unchanged into the property of the same name, in the same order;
        ''' nothing is checked, so a 0 key or a Nothing name is kept exactly as given.
        ''' </summary>
        Public Sub New(pkAno As Integer, nomeAno As String, pkTurma As Integer, nomeTurma As String, pkDisciplina As Integer, pkOfertaTurno As Integer,
                       pkMatrizCurricular As Integer, pkGrupoOpcaoDisciplinar As Integer, numeroTurno As Integer, nomeDisciplina As String,
                       pkOfertaCurricular As Integer, pkOfertaProfessor As Integer, temTurnos As Boolean, siglaEscola As String,
                       fkTipoDisciplina As Integer, tipoAplicacao As AppItem)
            Me.PK_Ano = pkAno
            Me.NomeAno = nomeAno
            Me.PK_Turma = pkTurma
            Me.NomeTurma = nomeTurma
            Me.PK_Disciplina = pkDisciplina
            Me.PK_OfertaTurno = pkOfertaTurno
            Me.PK_MatrizCurricular = pkMatrizCurricular
            Me.PK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar
            Me.NumeroTurno = numeroTurno
            Me.NomeDisciplina = nomeDisciplina
            Me.PK_OfertaCurricular = pkOfertaCurricular
            Me.PK_OfertaProfessor = pkOfertaProfessor
            Me.TemTurnos = temTurnos
            Me.SiglaEscola = siglaEscola
            Me.FK_TipoDisciplina = fkTipoDisciplina
            Me.TipoAplicacao = tipoAplicacao
        End Sub

        Public Property PK_Ano As Integer

        Public Property NomeAno As String

        ''' <summary>
        ''' The first detail's PK_Turma is the value DTOIdentificadorUnidadeLectiva.PkTurma returns
        ''' for the whole unit.
        ''' </summary>
        Public Property PK_Turma As Integer

        Public Property NomeTurma As String

        Public Property PK_Disciplina As Integer

        ''' <summary>
        ''' TextoApresentar adds the shift suffix only when this is above 0, TemTurnos is set and
        ''' the unit has exactly one detail.
        ''' </summary>
        Public Property PK_OfertaTurno As Integer

        Public Property PK_MatrizCurricular As Integer

        Public Property PK_GrupoOpcaoDisciplinar As Integer

        ''' <summary>
        ''' The N of the " - Turno N" suffix; it is ignored when the unit has several details or
        ''' PK_OfertaTurno is 0.
        ''' </summary>
        Public Property NumeroTurno As Integer

        ''' <summary>
        ''' Equal names appear once in TextoApresentar, so two shifts of "Português" in two classes
        ''' show just "Português".
        ''' </summary>
        Public Property NomeDisciplina As String

        Public Property PK_OfertaCurricular As Integer

        Public Property PK_OfertaProfessor As Integer

        Public Property TemTurnos As Boolean

        Public Property SiglaEscola As String

        Public Property FK_TipoDisciplina As Integer

        Public Property TipoAplicacao As AppItem

End Class
End Namespace
