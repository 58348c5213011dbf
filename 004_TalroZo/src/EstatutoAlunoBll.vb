' Copies student-statute records, namely corrective measures and recovery exams, from DTOs onto
' data-layer objects and saves them. Each method builds its object from the DTO's primary key. It
' copies the dates, the recovered justified and unjustified absences, the enrolment and the
' curricular matrix. It then saves and returns the key the object holds after saving. The two
' methods share no state and can be called in any order.
Imports InovarDal.DALENSINOBASICO

Public Class EstatutoAlunoBll


    ''' <summary>
    ''' Returns the key read after Save, so a caller that passed the key of a record not yet stored
    ''' gets back the key the save assigned, if any.
    ''' </summary>
    Public Function GravaMedidaCorrectivaAlunoDisciplina(ByVal medidaCorrectiva As DALDTOs.DTOEstatutoAlunoMedidaCorrectiva) As Integer

        Dim objEstatutoAlunoMedidasCorrectivasModulo As New EstatutoAlunoMedidasCorrectivasModulo(medidaCorrectiva.PK_EstatutoAlunoMedidasCorrectivas)

        objEstatutoAlunoMedidasCorrectivasModulo.Data = medidaCorrectiva.Data
        objEstatutoAlunoMedidasCorrectivasModulo.FaltasInJustificadasRecupera = medidaCorrectiva.FaltasInJustificadasRecupera
        objEstatutoAlunoMedidasCorrectivasModulo.FaltasJustificadasRecupera = medidaCorrectiva.FaltasJustificadasRecupera
        objEstatutoAlunoMedidasCorrectivasModulo.Fk_Matricula = medidaCorrectiva.FK_Matricula
        objEstatutoAlunoMedidasCorrectivasModulo.Fk_MatrizModular = medidaCorrectiva.FK_MatrizCurricular
        ' Left cuts Modalidade and Avaliacao to the column's maximum length, so an over-long text
        ' is truncated rather than rejected. For example, 300 characters against a limit of 255
        ' keep the first 255. A Nothing value becomes an empty string.
        objEstatutoAlunoMedidasCorrectivasModulo.Modalidade = Left(medidaCorrectiva.Modalidade, EstatutoAlunoMedidasCorrectiva.ModalidadeColumn.MaxLength)
        objEstatutoAlunoMedidasCorrectivasModulo.Avaliacao = Left(medidaCorrectiva.Avaliacao, EstatutoAlunoMedidasCorrectiva.AvaliacaoColumn.MaxLength)
        objEstatutoAlunoMedidasCorrectivasModulo.Save()
        Return objEstatutoAlunoMedidasCorrectivasModulo.Pk_EstatutoAlunoMedidasCorrectivasModulo
    End Function

    ''' <summary>
    ''' Mirrors the corrective-measure method field for field, but writes a recovery-exam record and
    ''' reads the text limits from that record's own columns.
    ''' </summary>
    Public Function GravaProvaRecuperacaoAlunoModulo(ByVal provaRecuperacao As DALDTOs.DTOEstatutoAlunoProvaRecuperacao) As Integer

        Dim objEstatutoAlunoProvasRecuperacaoModulo As New EstatutoAlunoProvasRecuperacaoModulo(provaRecuperacao.PK_EstatutoAlunoProvasRecuperacao)

        objEstatutoAlunoProvasRecuperacaoModulo.Data = provaRecuperacao.Data
        objEstatutoAlunoProvasRecuperacaoModulo.FaltasInJustificadasRecupera = provaRecuperacao.FaltasInJustificadasRecupera
        objEstatutoAlunoProvasRecuperacaoModulo.FaltasJustificadasRecupera = provaRecuperacao.FaltasJustificadasRecupera
        objEstatutoAlunoProvasRecuperacaoModulo.Fk_Matricula = provaRecuperacao.FK_Matricula
        objEstatutoAlunoProvasRecuperacaoModulo.Fk_MatrizModular = provaRecuperacao.FK_MatrizCurricular
        objEstatutoAlunoProvasRecuperacaoModulo.Modalidade = Left(provaRecuperacao.Modalidade, EstatutoAlunoProvasRecuperacaoModulo.ModalidadeColumn.MaxLength)
        objEstatutoAlunoProvasRecuperacaoModulo.Avaliacao = Left(provaRecuperacao.Avaliacao, EstatutoAlunoProvasRecuperacaoModulo.AvaliacaoColumn.MaxLength)
        objEstatutoAlunoProvasRecuperacaoModulo.Save()
        Return objEstatutoAlunoProvasRecuperacaoModulo.Pk_EstatutoAlunoProvasRecuperacaoModulo
    End Function
End Class
