' Writes the percentage-target, expected-result and result-date records of the student record book
' through SubSonic active-record entities, and checks expected results for duplicates. Each save
' builds an entity from the caller's id, copies the DTO or parameter values onto it and calls
' Save. GravaResultadoEsperado calls ResultadoEsperadoExiste first and skips the write when an
' identical row is found.
Imports Relatorios.Common
Imports SubSonic
Imports InovarDal
Imports TalroZo.DALDTOs
Namespace CadernetaDoAluno
Public Class ResultadosMetasService
    ''' <summary>
    ''' The school year comes as a separate argument, not from the DTO. Every listed field is
    ''' overwritten, and Save runs without the dirty check that GravaResultadoEsperado uses.
    ''' </summary>
    Public Shared Sub SaveMestasPercentagens(ByVal d As DtoMetasPercentagem, anoLectivo As Integer)
        Dim entity As New InovarDal.DALENSINOBASICO.MetasPercentagen(d.IdMeta)
        entity.Fk_Disciplina = d.IdDisciplina
        entity.Fk_NivelEnsino = d.IdNivel
        entity.Fk_Ano = d.IdAno
        entity.Percentagem = d.PercentagemMeta
        entity.AnoLectivo = anoLectivo
        entity.Save()
    End Sub
    ''' <summary>
    ''' Returns the primary key read after Save, so a caller saving a new record gets the key
    ''' assigned to it.
    ''' </summary>
    Public Shared Function SaveDataResultadoEsperados(ByVal d As DtoResultadosEsperadosDataAluno) As Integer
        Dim entity As New InovarDal.DALENSINOBASICO.ResultadosData(d.IdResultadosDatas)
        entity.Fk_Aluno = d.IdAluno
        entity.Fk_ResultadosEsperados = d.IdResultadosEsperados
        entity.AnoLectivo = d.AnoLectivo
        entity.Data = d.Data
        entity.Save()
        Return entity.Pk_ResultadosDatas
    End Function
    Public Shared Function GravaResultadoEsperado(ByVal id As Integer, ByVal descricao As String, ByVal idNivelEnsino As Integer, ByVal idDisciplina As Integer, ByVal ano As Integer) As Integer
        ' The duplicate check ignores id, so resubmitting the same description, level, discipline
        ' and year for an existing row also returns 0 and writes nothing. A result of 0 therefore
        ' means no save was done.
        If ResultadoEsperadoExiste(descricao, idNivelEnsino, idDisciplina, ano) Then
            Return 0
        End If
        Dim entity As New InovarDal.DALENSINOBASICO.ResultadosEsperado(id)
        entity.Descricao = descricao
        entity.Fk_Disciplina = idDisciplina
        entity.Fk_NivelEnsino = idNivelEnsino
        entity.AnoLectivo = ano

        ' Save is skipped when no assigned value changed, but the key is still returned.
        If entity.IsDirty Then
            entity.Save()
        End If

        Return entity.Pk_ResultadoEsperado
    End Function

    Public Shared Sub ApagaResultado(ByVal idResultado As Integer)
        DALENSINOBASICO.ResultadosEsperado.Delete(idResultado)
    End Sub

    Public Shared Function ResultadoEsperadoExiste(ByVal descricao As String, ByVal idNivelEnsino As Integer, idDisciplina As Integer, ano As Integer) As Boolean
        ' All four conditions are ANDed and the description must match exactly. The scalar result
        ' of the query is read as a Boolean.
        Return DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.ResultadosEsperado.Schema).Where(DALENSINOBASICO.ResultadosEsperado.Columns.Descricao).IsEqualTo(descricao).And(DALENSINOBASICO.ResultadosEsperado.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(DALENSINOBASICO.ResultadosEsperado.Columns.AnoLectivo).IsEqualTo(ano).And(DALENSINOBASICO.ResultadosEsperado.Columns.Fk_NivelEnsino).IsEqualTo(idNivelEnsino).ExecuteScalar(Of Boolean)()
    End Function
End Class
End Namespace
