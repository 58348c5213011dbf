' Builds, for one enrolment and one school year, a per-discipline view that pairs the interim
' syntheses of the three periods with the final syntheses of the three periods. Both public
' functions run two SubSonic queries filtered on Fk_Matricula and AnoLectivo and load the interim
' rows into a dictionary. They then walk the final rows to merge with or add to it, and finally
' add the disciplines that have only interim syntheses. Missing halves are filled with empty
' strings, so each discipline found in either table appears once. One function keys the result by
' the discipline's full name from a join on Disciplina, the other by discipline id.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports TalroZo.DALDTOs
Imports TalroZo.CadernetaDoAluno
Namespace CadernetaDoAluno
Public Class SintesesSevice
    ''' <summary>
    ''' Devolve um dictionary das sinteses intercalares
    ''' </summary>
    ''' <param name="anoLectivo">Por esta na forma 2015 e não 2015/2016</param>
    Public Overloads Shared Function GetSintesesDisciplinaByIDMatriculaAndAnoLectivo2(ByVal idMatricula As Integer, anoLectivo As Integer) As Dictionary(Of String, DtoSintesesDisciplinaIntercalarFinal)
        ' The result is keyed by the discipline's NomeExtenso. The second dictionary holds the
        ' interim DTOs under the same key until the final rows are processed.
        Dim listReturn As New Dictionary(Of String, DtoSintesesDisciplinaIntercalarFinal)
        Dim dictSintesesIntercalar As New Dictionary(Of String, DtoSinteseIntecalarDisciplinaCaderneta)

        ' The inner join on Disciplina supplies NomeExtenso, which becomes the dictionary key, so
        ' an interim row whose discipline has no Disciplina row is dropped. ExecuteDataSet returns
        ' the rows in Tables(0).
        Dim dataTableSintesesIntercalares = DB.Select(SintesesDisciplinaIntercalare.Columns.Fk_Aluno, SintesesDisciplinaIntercalare.Columns.Fk_Matricula, SintesesDisciplinaIntercalare.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, SintesesDisciplinaIntercalare.Columns.AnoLectivo, SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo1, SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo2, SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo3) _
                                            .From(SintesesDisciplinaIntercalare.Schema) _
                                            .InnerJoin(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, SintesesDisciplinaIntercalare.Fk_DisciplinaColumn) _
                                            .Where(SintesesDisciplinaIntercalare.Columns.Fk_Matricula).IsEqualTo(idMatricula).And(SintesesDisciplinaIntercalare.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)

        ' Same shape as the interim query, run against the final-synthesis table, so both result
        ' sets carry the same key column.
        Dim dataTableSintesesFinais = DB.Select(SintesesDisciplinaFinal.Columns.Fk_Aluno, SintesesDisciplinaFinal.Columns.Fk_Matricula, SintesesDisciplinaFinal.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, SintesesDisciplinaFinal.Columns.AnoLectivo, SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo1, SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo2, SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo3) _
                                            .From(SintesesDisciplinaFinal.Schema) _
                                            .InnerJoin(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, SintesesDisciplinaFinal.Fk_DisciplinaColumn) _
                                            .Where(SintesesDisciplinaFinal.Columns.Fk_Matricula).IsEqualTo(idMatricula).And(SintesesDisciplinaFinal.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)

        ' Each interim row becomes a DTO. Try is given 0 as the fallback for the id and year
        ' columns and no fallback for the three period texts.
        For Each row As Data.DataRow In dataTableSintesesIntercalares.Rows()
            Dim dto = New DtoSinteseIntecalarDisciplinaCaderneta(0,
                                                                 row.Try(SintesesDisciplinaFinal.Columns.Fk_Aluno, 0),
                                                                 row.Try(SintesesDisciplinaIntercalare.Columns.Fk_Disciplina, 0),
                                                                 row.Try(SintesesDisciplinaIntercalare.Columns.Fk_Matricula, 0),
                                                                 row.Try(SintesesDisciplinaIntercalare.Columns.AnoLectivo, 0),
                                                                 row.Try(SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo1),
                                                                 row.Try(SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo2),
                                                                 row.Try(SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo3))
            ' Assigning through the indexer overwrites, so when two rows share the same full name
            ' only the last one read is kept.
            dictSintesesIntercalar(row.Try(Disciplina.Columns.NomeExtenso)) = dto
        Next

        ' Each final row either merges with the interim entry of the same name or stands alone.
        ' For example, interim rows for A and B and final rows for B and C give B both halves and
        ' C only final texts, while A is added by the last loop.
        For Each row As Data.DataRow In dataTableSintesesFinais.Rows()
            If dictSintesesIntercalar.ContainsKey(row.Try(Disciplina.Columns.NomeExtenso)) Then
                ' In the merged entry the ids and the year come from the interim DTO, not from the
                ' final row.
                Dim dto As DtoSinteseIntecalarDisciplinaCaderneta = dictSintesesIntercalar.Item(row.Try(Disciplina.Columns.NomeExtenso))
                Dim dtoSinteseFinal = New DtoSintesesDisciplinaIntercalarFinal(0,
                                                          dto.IdAluno,
                                                          dto.IdDisciplina,
                                                          dto.IdMatricula,
                                                          dto.AnoLectivo,
                                                          dto.DescricaoSintese1Periodo,
                                                          dto.DescricaoSintese2Periodo,
                                                          dto.DescricaoSintese3Periodo,
                                                          row.Try(SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo1),
                                                          row.Try(SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo2),
                                                          row.Try(SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo3))

                listReturn(row.Try(Disciplina.Columns.NomeExtenso)) = dtoSinteseFinal

            Else
                ' There is no interim entry under this name, so the three interim texts are empty
                ' strings and the ids come from the final row.
                Dim dto = New DtoSintesesDisciplinaIntercalarFinal(0,
                                                           row.Try(SintesesDisciplinaFinal.Columns.Fk_Aluno, 0),
                                                           row.Try(SintesesDisciplinaFinal.Columns.Fk_Disciplina, 0),
                                                           row.Try(SintesesDisciplinaFinal.Columns.Fk_Matricula, 0),
                                                           row.Try(SintesesDisciplinaFinal.Columns.AnoLectivo, 0),
                                                           "",
                                                           "",
                                                           "",
                                                           row.Try(SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo1),
                                                           row.Try(SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo2),
                                                           row.Try(SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo3))

                listReturn(row.Try(Disciplina.Columns.NomeExtenso)) = dto
            End If
        Next

        ' Adds disciplines that have interim syntheses but no final row, with empty final texts.
        ' The ContainsKey test keeps the merged entries written above from being replaced.
        For Each key As String In dictSintesesIntercalar.Keys
            If Not listReturn.ContainsKey(key) Then
                Dim sintesesDisciplinaIntercalar As DtoSinteseIntecalarDisciplinaCaderneta = dictSintesesIntercalar(key)
                Dim dtoFinal = New DtoSintesesDisciplinaIntercalarFinal(0,
                                                        sintesesDisciplinaIntercalar.IdAluno,
                                                        sintesesDisciplinaIntercalar.IdDisciplina,
                                                        sintesesDisciplinaIntercalar.IdMatricula,
                                                        sintesesDisciplinaIntercalar.AnoLectivo,
                                                        sintesesDisciplinaIntercalar.DescricaoSintese1Periodo,
                                                        sintesesDisciplinaIntercalar.DescricaoSintese2Periodo,
                                                        sintesesDisciplinaIntercalar.DescricaoSintese3Periodo,
                                                        "", "", "")
                listReturn(key) = dtoFinal
            End If
        Next

        ' The result is empty when neither table has rows for this enrolment and year.
        Return listReturn
    End Function


    ''' <summary>
    ''' Devolve um dictionary das sinteses intercalares
    ''' </summary>
    ''' <param name="anoLectivo">Por esta na forma 2015 e não 2015/2016</param>
    Public Overloads Shared Function GetSintesesDisciplinaByIDMatriculaAndAnoLectivo(ByVal idMatricula As Integer, anoLectivo As Integer) As Dictionary(Of Integer, DtoSintesesDisciplinaIntercalarFinal)
        ' Performs the same merge as the function above, but keys by Fk_Disciplina and reads typed
        ' entities instead of DataRows. No join on Disciplina is needed, and two disciplines that
        ' share a name stay separate.
        Dim listReturn As New Dictionary(Of Integer, DtoSintesesDisciplinaIntercalarFinal)
        Dim dictSintesesIntercalar As New Dictionary(Of Integer, DtoSinteseIntecalarDisciplinaCaderneta)
        ' Selects the seven listed columns of the interim table for this enrolment and year and
        ' loads them into the generated collection type.
        Dim sintesesIntercalares = DB.Select(SintesesDisciplinaIntercalare.Columns.Fk_Aluno, SintesesDisciplinaIntercalare.Columns.Fk_Matricula, SintesesDisciplinaIntercalare.Columns.Fk_Disciplina, SintesesDisciplinaIntercalare.Columns.AnoLectivo, SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo1, SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo2, SintesesDisciplinaIntercalare.Columns.SinteseDisciplinaIntercalarPeriodo3) _
                                            .From(SintesesDisciplinaIntercalare.Schema) _
                                            .Where(SintesesDisciplinaIntercalare.Columns.Fk_Matricula).IsEqualTo(idMatricula).And(SintesesDisciplinaIntercalare.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteAsCollection(Of DALENSINOBASICO.SintesesDisciplinaIntercalareCollection)()

        Dim sintesesFinais = DB.Select(SintesesDisciplinaFinal.Columns.Fk_Aluno, SintesesDisciplinaFinal.Columns.Fk_Matricula, SintesesDisciplinaFinal.Columns.Fk_Disciplina, SintesesDisciplinaFinal.Columns.AnoLectivo, SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo1, SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo2, SintesesDisciplinaFinal.Columns.SinteseDisciplinaFinalPeriodo3) _
                                            .From(SintesesDisciplinaFinal.Schema) _
                                            .Where(SintesesDisciplinaFinal.Columns.Fk_Matricula).IsEqualTo(idMatricula).And(SintesesDisciplinaFinal.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteAsCollection(Of DALENSINOBASICO.SintesesDisciplinaFinalCollection)()

        ' Rows with a repeated Fk_Disciplina overwrite earlier ones in the dictionary, so the last
        ' one read wins.
        For Each sinteseItr As DALENSINOBASICO.SintesesDisciplinaIntercalare In sintesesIntercalares
            Dim dto = New DtoSinteseIntecalarDisciplinaCaderneta(0,
                                                                 sinteseItr.Fk_Aluno,
                                                                 sinteseItr.Fk_Disciplina,
                                                                 sinteseItr.Fk_Matricula,
                                                                 sinteseItr.AnoLectivo,
                                                                 sinteseItr.SinteseDisciplinaIntercalarPeriodo1,
                                                                 sinteseItr.SinteseDisciplinaIntercalarPeriodo2,
                                                                 sinteseItr.SinteseDisciplinaIntercalarPeriodo3)
            ' The discipline id is the key that links the interim and final halves in the loops
            ' below.
            dictSintesesIntercalar(sinteseItr.Fk_Disciplina) = dto
        Next

        ' A final row with a matching discipline id gets the interim texts copied in, with the ids
        ' taken from the interim DTO. The entry is set through the indexer, so for a repeated
        ' Fk_Disciplina among the final rows the last one wins.
        For Each sinteseFinal As DALENSINOBASICO.SintesesDisciplinaFinal In sintesesFinais
            If dictSintesesIntercalar.ContainsKey(sinteseFinal.Fk_Disciplina) Then
                Dim dto As DtoSinteseIntecalarDisciplinaCaderneta = dictSintesesIntercalar.Item(sinteseFinal.Fk_Disciplina)
                Dim dtoSinteseFinal = New DtoSintesesDisciplinaIntercalarFinal(0,
                                                          dto.IdAluno,
                                                          dto.IdDisciplina,
                                                          dto.IdMatricula,
                                                          dto.AnoLectivo,
                                                          dto.DescricaoSintese1Periodo,
                                                          dto.DescricaoSintese2Periodo,
                                                          dto.DescricaoSintese3Periodo,
                                                          sinteseFinal.SinteseDisciplinaFinalPeriodo1,
                                                          sinteseFinal.SinteseDisciplinaFinalPeriodo2,
                                                          sinteseFinal.SinteseDisciplinaFinalPeriodo3)

                listReturn(sinteseFinal.Fk_Disciplina) = dtoSinteseFinal
            Else
                ' This discipline has only a final row, so the interim texts are empty and the ids
                ' come from the final entity.
                Dim dto = New DtoSintesesDisciplinaIntercalarFinal(0,
                                                           sinteseFinal.Fk_Aluno,
                                                           sinteseFinal.Fk_Disciplina,
                                                           sinteseFinal.Fk_Matricula,
                                                           sinteseFinal.AnoLectivo,
                                                           "",
                                                           "",
                                                           "",
                                                           sinteseFinal.SinteseDisciplinaFinalPeriodo1,
                                                           sinteseFinal.SinteseDisciplinaFinalPeriodo2,
                                                           sinteseFinal.SinteseDisciplinaFinalPeriodo3)

                listReturn(sinteseFinal.Fk_Disciplina) = dto
            End If
        Next
        ' Disciplines with only interim syntheses get empty final texts. Entries already set by
        ' the merge loop are left unchanged.
        For Each key As Integer In dictSintesesIntercalar.Keys
            If Not listReturn.ContainsKey(key) Then
                Dim sintesesDisciplinaIntercalar As DtoSinteseIntecalarDisciplinaCaderneta = dictSintesesIntercalar(key)
                Dim dtoFinal = New DtoSintesesDisciplinaIntercalarFinal(0,
                                                        sintesesDisciplinaIntercalar.IdAluno,
                                                        sintesesDisciplinaIntercalar.IdDisciplina,
                                                        sintesesDisciplinaIntercalar.IdMatricula,
                                                        sintesesDisciplinaIntercalar.AnoLectivo,
                                                        sintesesDisciplinaIntercalar.DescricaoSintese1Periodo,
                                                        sintesesDisciplinaIntercalar.DescricaoSintese2Periodo,
                                                        sintesesDisciplinaIntercalar.DescricaoSintese3Periodo,
                                                        "", "", "")
                listReturn(key) = dtoFinal
            End If
        Next

        ' The dictionary is empty when neither query returned rows for this enrolment and year.
        Return listReturn
    End Function

End Class
End Namespace
