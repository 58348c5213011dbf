' Builds a printable table of a student's module grades from every enrolment in the same group of
' levels, plus a legend for non-numeric grades. Listar creates the empty table from GetStructure
' and queries distinct curricular matrix and subject pairs. It then walks each matrix's modules
' and appends one row per module with that module's evaluation. Matching non-numeric grades are
' gathered in a dictionary and joined into the ByRef legend at the end.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.EnsinoBasico.Vocacional
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.Extensions.Data
Namespace EnsinoBasico.Impressao
    Public Class EB169

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Obtém datatable com a relação das avaliações de todos os anos associados com o mesmo plano curricular e para todos os anos.
        ''' Isto é, o plano foi actualizado durante 1 ou mais anos.
        ''' </summary>
        ''' <param name="pkMatricula"></param>
        ''' <param name="apenasModulosComNotas"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Listar(pkMatricula As Int32, apenasModulosComNotas As Boolean, ByRef legenda As String) As DataTable
            Dim stu = GetStructure()

            Dim MatriculaServices As New Vocacional.MatriculaService
            Dim CurriculosSvc As New CurriculosService
            Dim CursoSvc As New Vocacional.CursoService
            Dim AvaliacaoSvc As New Vocacional.AvaliacaoService

            Dim dalMatricula As New Matricula(pkMatricula)
            ' Widens the query below to any enrolment of the same student whose level is among
            ' those returned for this enrolment's Fk_Nivel.
            Dim anosDoNivel As List(Of Integer) = CurriculosSvc.ListarAnosIdsDoNivelEnsinoPeloAno(dalMatricula.Fk_Nivel)
            Dim dic As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim avaliacoes As List(Of DALDTOs.DTOTipoAvaliacao) = AvaliacaoSecundario.GetNotasCEIPositivas

            ' para cada ano segue o plano
            Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & MatrizCurricular.Columns.Pk_MatrizCurricular & " MatrizCurricularId", Disciplina.Columns.NomeExtenso & " Disciplina") _
                    .From(LinhaMatricula.Schema) _
                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                    .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(dalMatricula.Fk_Aluno) _
                    .And(Matricula.Columns.Fk_Nivel).In(anosDoNivel) _
                    .ExecuteDataSet().Tables(0)

                ' DISTINCT makes a matrix that appears in several enrolments produce a single row,
                ' so its modules are listed once.
                For Each dr As DataRow In dt.Rows
                    Dim MatrizCurricularId As Integer = dr.Try("MatrizCurricularId", 0)
                    Dim Disciplina As String = dr.Try("Disciplina")

                    For Each modulo In CursoSvc.ListarModulosDaMatriz(MatrizCurricularId)
                        ' The evaluation is looked up with the pkMatricula passed in, whichever
                        ' enrolment the matrix came from.
                        Dim avaliacao = AvaliacaoSvc.ListarAvaliacao(pkMatricula, MatrizCurricularId, modulo.Pk_MatrizModuloVocacional)

                        If apenasModulosComNotas AndAlso avaliacao.Nota.Trim = "" Then Continue For

                        ' Values follow the column order set in GetStructure; a date with year
                        ' 1900 or earlier, such as a default DateTime whose year is 1, is printed
                        ' as an empty string.
                        stu.Rows.Add( _
                                Disciplina, _
                                modulo.UltimoAnoDaDistribuicao.Ano, _
                                modulo.NumeroParaMostrar, _
                                modulo.Descricao, _
                                avaliacao.Nota, _
                                If(avaliacao.DataNota.Year > 1900, avaliacao.DataNota.To_ddmmyyyy_ZeroPadded, ""))

                        ' A numeric grade such as 14 adds nothing here; a non-blank code equal to
                        ' some Valor in avaliacoes adds that code with its Descricao once, and
                        ' unlisted codes are ignored.
                        If Not String.IsNullOrEmpty(avaliacao.Nota.Trim) AndAlso Not IsNumeric(avaliacao.Nota) Then
                            Dim av = avaliacoes.FirstOrDefault(Function(x) x.Valor = avaliacao.Nota.Trim)
                            If av IsNot Nothing AndAlso Not dic.ContainsKey(av.Valor) Then dic.Add(av.Valor, av.Descricao)
                        End If
                    Next
                Next
            End Using

            stu.AcceptChanges()

            ' legenda is assigned only when some grade matched, so otherwise it keeps the caller's
            ' value; for example, entries X with descX and Y with descY give "X-descX, Y-descY".
            If dic.Any Then
                legenda = String.Join(", ", dic.Select(Function(x) String.Format("{0}-{1}", x.Key, x.Value)))
            End If

            Return stu
        End Function

        ''' <summary>
        ''' All six columns are strings, so year, module number and date are stored as already
        ''' formatted text.
        ''' </summary>
        Private Function GetStructure() As DataTable
            Dim tb As New DataTable

            tb.Columns.Add("Disciplina", GetType(String))
            tb.Columns.Add("Ano", GetType(String))
            tb.Columns.Add("NumeroModulo", GetType(String))
            tb.Columns.Add("NomeModulo", GetType(String))
            tb.Columns.Add("Nota", GetType(String))
            tb.Columns.Add("DataNota", GetType(String))

            tb.AcceptChanges()

            Return tb
        End Function
    End Class
End Namespace
