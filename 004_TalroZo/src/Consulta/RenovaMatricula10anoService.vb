Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALENSINOBASICO

Namespace Consulta
    ''' <summary>
    ''' The subjects a 10th-year student chose when renewing the enrolment.
    ''' </summary>
    Public Class RenovaMatricula10anoService

        ''' <summary>
        ''' A subject chosen in a secondary renewal: the subject, its option group and type, and
        ''' whether the student failed it.
        ''' </summary>
        Public Class DisciplinaSecundario
            Public Property idDisciplina As Integer
            Public Property idGrupo As Integer
            Public Property idTipo As Integer
            Public Property reprovado As Boolean
        End Class

        ''' <summary>
        ''' The subjects stored for the renewal pkrenovacao, as the 12th-year service lists its own
        ''' (no curriculum row and no grades; the 10th-year choices keep no school year, 0).
        ''' </summary>
        Public Function GetDisciplinasRenovacaoMatricula(ByVal pkrenovacao As Integer) As List(Of DALDTOs.DTODisciplinaAlunoPossui)
            Dim dt As DataTable = DB.Select(PreMatriculasDisciplinas10ano.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, PreMatriculasDisciplinas10ano.Columns.Fk_GrupoOpcaoDisciplinar, PreMatriculasDisciplinas10ano.Columns.Fk_TipoDisciplina) _
                                    .From(PreMatriculasDisciplinas10ano.Schema) _
                                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, PreMatriculasDisciplinas10ano.Fk_DisciplinaColumn) _
                                    .Where(PreMatriculasDisciplinas10ano.Columns.Fk_RenovacaoMatricula).IsEqualTo(pkrenovacao) _
                                    .ExecuteDataSet.Tables(0)
            Dim llista As New List(Of DALDTOs.DTODisciplinaAlunoPossui)
            For Each dr As DataRow In dt.Rows
                llista.Add(New DALDTOs.DTODisciplinaAlunoPossui(DataRows.Try(dr, PreMatriculasDisciplinas10ano.Columns.Fk_Disciplina, 0),
                                                               DataRows.Try(dr, Disciplina.Columns.NomeExtenso),
                                                               0,
                                                               DataRows.Try(dr, PreMatriculasDisciplinas10ano.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                                               DataRows.Try(dr, PreMatriculasDisciplinas10ano.Columns.Fk_TipoDisciplina, 0),
                                                               0, "", "", ""))
            Next
            Return llista
        End Function

    End Class
End Namespace
