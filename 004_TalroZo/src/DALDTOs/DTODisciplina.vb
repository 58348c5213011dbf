' Describes one subject as offered in a curricular offer and shift, with its names, grouping,
' type, matrix keys and order. Only the full constructor fills it, and the empty one leaves every
' member at its type default.
Namespace DALDTOs

    Public Class DTODisciplina
        Property Pk_Disciplina As Integer
        Property NomeExtenso As String
        Property NomeReduzido As String
        Property Sigla As String
        Property Fk_GrupoOpcaoDisciplinar As Integer
        Property Pk_OfertaCurricular As Integer
        Property FK_OfertaTurno As Integer
        Property Turno As Integer
        Property Info As String
        Property FK_TipoDisciplina As Integer
        Property FK_MatrizModuloVocacional As Integer
        Property Componente As String
        Property FK_MatrizCurricular As Integer
        Property Ordem As Integer
        Public Sub New()

        End Sub
        Public Sub New(pkDisciplina As Integer,
        _nomeExtenso As String,
        _nomeReduzido As String,
        _sigla As String,
        fkGrupoOpcaoDisciplinar As Integer,
        fkOfertaCurricular As Integer,
        fkOfertaTurno As Integer,
        turno As Integer,
        infoDisciplina As String,
        fkTipoDisciplina As Integer,
        fkMatrizModuloVocacional As Integer,
        componente As String)
            Pk_Disciplina = pkDisciplina
            ' The info text is appended to the full name with no separator, so "Matemática" and "
            ' (A)" give "Matemática (A)", while Info keeps only the suffix.
            NomeExtenso = _nomeExtenso & infoDisciplina
            NomeReduzido = _nomeReduzido
            Sigla = _sigla
            Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            ' The offer argument is stored in Pk_OfertaCurricular, and neither constructor sets
            ' FK_MatrizCurricular or Ordem.
            Pk_OfertaCurricular = fkOfertaCurricular
            FK_OfertaTurno = fkOfertaTurno
            Me.Turno = turno
            Info = infoDisciplina
            FK_TipoDisciplina = fkTipoDisciplina
            FK_MatrizModuloVocacional = fkMatrizModuloVocacional
            Me.Componente = componente
        End Sub
    End Class
End Namespace
