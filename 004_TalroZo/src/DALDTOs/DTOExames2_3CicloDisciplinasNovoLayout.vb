' Holds one exam-discipline record as auto-properties: registo key, discipline key and name, grade
' key, school, year, teaching level and an external flag. The positional constructor sets all of
' them.
Namespace DALDTOs
Public Class DTOExames2_3CicloDisciplinasNovoLayout
    Property Pk_RegistoExames2_3Ciclo As Integer
    Property Fk_Disciplina As Integer
    Property Disciplina As String
    Property Fk_NotaExame As Integer
    Property FK_Escola As Integer
    Property Ano_Lectivo As Integer
    Property FK_NivelEnsino As Integer
    Property Externo As Boolean

    ''' <summary>
    ''' Fk_NotaExame is an Integer here, unlike the Double FK_NotaExame of DTOExames2_3Ciclo.
    ''' </summary>
    Sub New(PkRegistoExames2_3Ciclo As Integer, FkDisciplina As Integer, Disciplina As String, FkNotaExame As Integer, FKEscola As Integer, AnoLectivo As Integer, FKNivelEnsino As Integer, externo As Boolean)
        Me.Pk_RegistoExames2_3Ciclo = PkRegistoExames2_3Ciclo
        Me.Fk_Disciplina = FkDisciplina
        Me.Disciplina = Disciplina
        Me.Fk_NotaExame = FkNotaExame
        Me.FK_Escola = FKEscola
        Me.Ano_Lectivo = AnoLectivo
        Me.FK_NivelEnsino = FKNivelEnsino
        Me.Externo = externo
    End Sub
End Class
End Namespace
