Imports BriteRix.DAL

Namespace Profissional
    ''' <summary>
    ''' What the timetable import reads of a vocational class.
    ''' </summary>
    Public Class HorarioProfissional

        ''' <summary>
        ''' The class's subjects, one row per shift offer (Pk_Disciplina, NomeExtenso,
        ''' FK_GrupoOpcaoDisciplinar, Numero, FK_ComponenteFormacao), in the offers' order, read
        ''' through the curricular distribution as TurmaService.DaListaDisciplinasTurma reads them.
        ''' </summary>
        Public Shared Function GetDisciplinasTurma(idTurma As Integer) As DataTable
            Return DB.Select("DISTINCT " & Disciplina.PK_DisciplinaColumn.QualifiedName & " Pk_Disciplina",
                             Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso",
                             MatrizCurricular.FK_GrupoOpcaoDisciplinarColumn.QualifiedName & " FK_GrupoOpcaoDisciplinar",
                             OfertaTurno.NumeroColumn.QualifiedName & " Numero",
                             MatrizCurricular.FK_ComponenteFormacaoColumn.QualifiedName & " FK_ComponenteFormacao",
                             OfertaCurricular.OrdemColumn.QualifiedName & " Ordem") _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.PK_DisciplinaColumn, MatrizCurricular.FK_DisciplinaColumn) _
                .InnerJoin(OfertaTurno.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(idTurma) _
                .OrderAsc(OfertaCurricular.Columns.Ordem) _
                .ExecuteDataSet().Tables(0)
        End Function

    End Class
End Namespace
