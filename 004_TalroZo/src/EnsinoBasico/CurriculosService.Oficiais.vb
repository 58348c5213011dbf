Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Partial Public Class CurriculosService

        ''' <summary>
        ''' The subjects of the 4th year (Fk_Ano 8) of the official first-cycle curriculum of
        ''' Decreto-Lei 91/2013.
        ''' </summary>
        Public Function ListarIdsDisciplinasOficiaisDoQuartoAnoDecreto912013() As List(Of Integer)
            Return ListarIdsDisciplinasOficiaisDoQuartoAno("91/2013")
        End Function

        ''' <summary>The 4th-year subjects of the official first-cycle curriculum of Decreto-Lei 176/2014.</summary>
        Public Function ListarIdsDisciplinasOficiaisDoQuartoAnoDecreto1762014() As List(Of Integer)
            Return ListarIdsDisciplinasOficiaisDoQuartoAno("176/2014")
        End Function

        ''' <summary>The 4th-year subjects of the official first-cycle curriculum of Decreto-Lei 55/2018.</summary>
        Public Function ListarIdsDisciplinasOficiaisDoQuartoAnoDecreto552018() As List(Of Integer)
            Return ListarIdsDisciplinasOficiaisDoQuartoAno("55/2018")
        End Function

        ''' <summary>
        ''' The subjects with a 4th-year distribution in the official first-cycle courses (level 2)
        ''' whose DecretoLei names the decree.
        ''' </summary>
        ''' <remarks>Rests on the course table: the curriculum of a decree is the official course whose DecretoLei text holds the decree's number.</remarks>
        Private Function ListarIdsDisciplinasOficiaisDoQuartoAno(decreto As String) As List(Of Integer)
            Return DB.Select("DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina) _
                     .From(MatrizCurricular.Schema) _
                     .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                     .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                     .Where(Curso.Columns.CursoOficial).IsNotEqualTo(0) _
                     .And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(2) _
                     .And(Curso.Columns.DecretoLei).Like("%" & decreto & "%") _
                     .And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(CInt(EnumAnosEscolares.quartoAno)) _
                     .ExecuteDataSet().Tables(0).Distinct(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina)
        End Function

        ''' <summary>The courses of a teaching level that are active in the school year.</summary>
        Public Function DaListaIdsCursosDoNivelEnsino(idNivelEnsino As Integer, anoLectivo As Integer) As List(Of Integer)
            Return New CursoCollection().Where(Curso.Columns.Fk_NivelEnsino, idNivelEnsino).Load() _
                .Where(Function(c) CheckIfCursoIsActivated(c, anoLectivo)) _
                .Select(Function(c) c.Pk_Curso).ToList()
        End Function

        ''' <summary>
        ''' The year keys (D_NomeAnoEscolar) of the teaching level the given year belongs to, in
        ''' their order within the level.
        ''' </summary>
        Public Function ListarAnosIdsDoNivelEnsinoPeloAno(fkAno As Integer) As List(Of Integer)
            Dim ano As New InovarDal.DALIDENT.NomeAnoEscolar(fkAno)
            If ano.IsNew Then Return New List(Of Integer)
            Return New InovarDal.DALIDENT.NomeAnoEscolarCollection() _
                .Where(InovarDal.DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, ano.Fk_NivelEnsino).Load() _
                .OrderBy(Function(a) a.OrdemNoNivel) _
                .Select(Function(a) a.Pk_NomeAnoEscolar).ToList()
        End Function

    End Class

End Namespace
