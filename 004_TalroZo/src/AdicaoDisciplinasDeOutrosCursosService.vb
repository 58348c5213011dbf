' Supports copying curriculum disciplines from official courses (CursoOficial <> 0) into another
' course, with courses matched across tables by Codigo_Interno. ListaCursos offers the candidate
' official courses. ListaDisciplinaDoCurso and DaListaDisciplinasDoCurso turn their curriculum
' rows into MatrizOficial items built with a Codigo_Interno as first argument, and
' DaListaDisciplinasDisponiveisParaCurriculo lists disciplines not yet used.
' GravaMatrizEDistribuicao writes chosen items into a target course, passing Matriz.CodCurso to
' DaDistribuicaoCurricular. It copies matrix, type, exam and distribution rows when that lookup
' finds them and creates rows with fixed values when it does not. VerificaSeDisciplinaJaExiste
' checks for an existing discipline and group first, reactivating an inactive match of the same
' type.
Imports InovarDal
Imports TalroZo.DALDTOs
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Public Class AdicaoDisciplinasDeOutrosCursosService

   ''' <summary>
   ''' Returns a Key/Value table of official courses whose Codigo_Interno is in the fixed candidate
   ''' list, minus the code of course idCurso itself, so a course is never offered as a source for
   ''' itself. Key holds the Codigo_Interno, not Pk_Curso.
   ''' </summary>
   Public Function ListaCursos(idCurso As Integer) As DataTable
      Dim CursosPossiveis As New List(Of Integer)({278, 279, 280, 281, 613, 614, 615, 616, 635, 636, 637, 638})

      Dim cursoOriginal As New Curso(idCurso)
      ' List.Remove drops only the first match and does nothing when the code is not a candidate,
      ' in which case all twelve codes stay in the query.
      CursosPossiveis.Remove(cursoOriginal.Codigo_Interno)
      Dim colCursos = DB.Select.From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).In(CursosPossiveis).And(Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteAsCollection(Of CursoCollection)()
      Dim dtCursos As New DataTable
      dtCursos.Columns.Add("Key", GetType(Integer))
      dtCursos.Columns.Add("Value", GetType(String))
      dtCursos.AcceptChanges()

      For Each curso As Curso In colCursos
         Dim nome As String = curso.Nome
         ' In VB a Nothing string compares equal to "", so a null DecretoLei also leaves the name
         ' bare; otherwise "Nome" with DecretoLei "X" becomes "Nome (X)".
         If curso.DecretoLei <> "" Then
            nome &= " (" & curso.DecretoLei & ")"
         End If
         dtCursos.Rows.Add(curso.Codigo_Interno, nome)
      Next
      Return dtCursos
   End Function

   ''' <summary>
   ''' Reads the curriculum of the official course with the given Codigo_Interno in Ordem order, one
   ''' row per matrix and type correspondence, and turns each row into a MatrizOficial tagged with
   ''' that code. DISTINCT spans all selected columns, Ordem included, so rows differing in any of
   ''' them stay separate.
   ''' </summary>
   Public Function ListaDisciplinaDoCurso(codigoInterno As Integer) As List(Of MatrizOficial)

      Dim dt As DataTable = DB.Select(
      "DISTINCT " & Curso.Columns.Nome,
      MatrizCurricular.Columns.Fk_Disciplina,
      MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
      CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
      Disciplina.Columns.NomeExtenso,
      TipoDisciplinaSecundario.Columns.Designacao,
      MatrizCurricular.Columns.Ordem) _
      .From(Curso.Schema) _
      .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
      .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
      .InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
      .InnerJoin(TipoDisciplinaSecundario.Pk_TipoDisciplinaColumn, CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn) _
      .Where(Curso.Columns.Codigo_Interno).IsEqualTo(codigoInterno) _
      .And(Curso.Columns.CursoOficial).IsNotEqualTo(0) _
      .OrderAsc(MatrizCurricular.Columns.Ordem) _
      .ExecuteDataSet().Tables(0)
      Dim listaRetorno As New List(Of MatrizOficial)
      For Each dr As DataRow In dt.Rows
         Dim idDisciplina As Integer = DataRows.Try(dr, MatrizCurricular.Columns.Fk_Disciplina, 0)
         Dim idGrupo As Integer = DataRows.Try(dr, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
         Dim idTipo As Integer = DataRows.Try(dr, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
         Dim nomeDisciplina As String = DataRows.Try(dr, Disciplina.Columns.NomeExtenso)
         Dim nomeCurso As String = DataRows.Try(dr, Curso.Columns.Nome)
         Dim strTipo As String = DataRows.Try(dr, TipoDisciplinaSecundario.Columns.Designacao)

         ' Only groups 25, 26 and 43 get a suffix before the type; for example name "N", group 26
         ' and designation "T" give "N (LII) (T)", while any other group gives "N (T)".
         Select Case idGrupo
            Case 25
               nomeDisciplina += " (LI)"
            Case 26
               nomeDisciplina += " (LII)"
            Case 43
               nomeDisciplina += " (LIII)"
         End Select

         nomeDisciplina &= " (" & strTipo & ")"

         listaRetorno.Add(New MatrizOficial(codigoInterno, idDisciplina, idGrupo, idTipo, nomeDisciplina, nomeCurso, strTipo))
      Next
      Return listaRetorno
   End Function

   ''' <summary>
   ''' Compares course idCurso with the official course sharing its Codigo_Interno and returns the
   ''' official-course entries the given course lacks, tagged with the given course's code and name.
   ''' When idCurso is itself that official course both queries read the same rows and the result is
   ''' empty.
   ''' </summary>
   Public Function DaListaDisciplinasDoCurso(idCurso As Integer) As List(Of MatrizOficial)
      Dim cursoOriginal As New Curso(idCurso)

      Dim curso As Curso = DB.Select.From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).IsEqualTo(cursoOriginal.Codigo_Interno).And(Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteSingle(Of Curso)()

      ' The WHERE is appended to the built text so the same parameterised statement can run twice
      ' with different @Pk_Curso values; the builder adds no WHERE of its own here.
      Dim strSql As String = DB.Select(Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, TipoDisciplinaSecundario.Columns.Designacao).From(Curso.Schema) _
      .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
      .InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
      .InnerJoin(TipoDisciplinaSecundario.Pk_TipoDisciplinaColumn, CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn) _
      .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
      .BuildSqlStatement() & " WHERE " & MatrizCurricular.Columns.Fk_Curso & " = @Pk_Curso"

      ' dtOriginal holds the official course's rows and dtAComparar the given course's rows.
      Dim dtOriginal As DataTable = SQL.Q(BdItem.Serviços, strSql, SQL.Parameter("Pk_Curso", curso.Pk_Curso))

      Dim dtAComparar As DataTable = SQL.Q(BdItem.Serviços, strSql, SQL.Parameter("Pk_Curso", cursoOriginal.Pk_Curso))

      Dim listaRetorno As New List(Of MatrizOficial)
      For Each dr As DataRow In dtOriginal.Rows
         Dim nomeDisciplina As String = DataRows.Try(dr, Disciplina.Columns.NomeExtenso)
         Dim strTipo As String = DataRows.Try(dr, TipoDisciplinaSecundario.Columns.Designacao)
         Dim idDisciplina As Integer = DataRows.Try(dr, MatrizCurricular.Columns.Fk_Disciplina, 0)
         Dim idGrupo As Integer = DataRows.Try(dr, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
         Dim idTipo As Integer = DataRows.Try(dr, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

         ' A row is skipped when the given course already has the same discipline, group and type;
         ' all three are integers, so the filter text needs no quoting.
         Dim drFiltrada() As DataRow = dtAComparar.Select(MatrizCurricular.Columns.Fk_Disciplina & " = " & idDisciplina & " AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & idGrupo & " AND " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = " & idTipo)
         If drFiltrada.Length <> 0 Then
            Continue For
         End If
         ' Same groups as in ListaDisciplinaDoCurso but with LE suffixes, e.g. group 43 gives "
         ' (LEIII)".
         Select Case idGrupo
            Case 25
               nomeDisciplina += " (LEI)"
            Case 26
               nomeDisciplina += " (LEII)"
            Case 43
               nomeDisciplina += " (LEIII)"
         End Select
         nomeDisciplina &= " (" & strTipo & ")"

         listaRetorno.Add(New MatrizOficial(cursoOriginal.Codigo_Interno, idDisciplina, idGrupo, idTipo, nomeDisciplina, cursoOriginal.Nome, strTipo))
      Next
      Return listaRetorno
   End Function

   ''' <summary>
   ''' lDUsadas holds Pk_MatrizCurricular ids, not discipline ids: their disciplines are looked up
   ''' and every discipline outside that set is returned, ordered by name, as a MatrizOficial with
   ''' zero course, group and type and empty names.
   ''' </summary>
   Public Function DaListaDisciplinasDisponiveisParaCurriculo(lDUsadas As List(Of Integer)) As List(Of MatrizOficial)
      Dim listaMatrizes As MatrizCurricularCollection = New MatrizCurricularCollection().Where(MatrizCurricular.Columns.Pk_MatrizCurricular, Comparison.In, lDUsadas).Load()

      ' Distinct so a discipline used by several matrix rows enters the NOT IN list once.
      Dim idsDisciplinas As IEnumerable(Of Integer) = listaMatrizes.Select(Function(x) x.Fk_Disciplina).Distinct

      Dim lista As New List(Of MatrizOficial)
      Dim colDisciplinas = DB.Select.From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).NotIn(idsDisciplinas).OrderAsc(Disciplina.Columns.NomeExtenso).ExecuteAsCollection(Of DisciplinaCollection)()
      For Each disciplina As Disciplina In colDisciplinas
         lista.Add(New MatrizOficial(0, disciplina.Pk_Disciplina, 0, 0, disciplina.NomeExtenso, "", ""))
      Next
      Return lista
   End Function

   ''' <summary>
   ''' Writes each item into course pkCurso. When DaDistribuicaoCurricular finds distribution rows,
   ''' matrix, type, exam and distribution rows are copied from the official course; otherwise new
   ''' rows with fixed values are created, placed right after the last type-6 row when
   ''' ccSaoOfertaDL55 is set, or after the highest Ordem otherwise.
   ''' </summary>
   Public Function GravaMatrizEDistribuicao(lista As List(Of MatrizOficial), pkCurso As Integer, ccSaoOfertaDL55 As Boolean) As List(Of DALDTOs.DTODisciplinasTurmas3Ciclo)
      Dim lMatrizes As New List(Of DALDTOs.DTODisciplinasTurmas3Ciclo)
      Dim novoAno As Integer = 2

      Dim curso As New Curso(pkCurso)
      For Each Matriz As MatrizOficial In lista
         ' Matriz.CodCurso is matched as a Codigo_Interno with CursoOficial <> 0, so this reads
         ' the official course's distribution for the same discipline, group and type.
         Dim colDistribuicao As List(Of DistribuicaoCurricular) = DaDistribuicaoCurricular(Matriz.CodCurso, Matriz.IDDisciplina, Matriz.IDGrupo, Matriz.IDTipo)
         If colDistribuicao.Count > 0 Then
            Dim matrizExistente As New MatrizCurricular(colDistribuicao.First.Fk_MatrizCurricular)
            ' Loaded by its Fk_MatrizCurricular; IsNew stays True when the source has no exam row,
            ' which both exam copies below check.
            Dim ExameExistente As New MatrizExame(MatrizExame.Columns.Fk_MatrizCurricular, colDistribuicao.First.Fk_MatrizCurricular)
            Dim newMatriz As New MatrizCurricular()
            newMatriz.Fk_Curso = pkCurso
            newMatriz.Fk_Disciplina = Matriz.IDDisciplina
            newMatriz.Fk_GrupoOpcaoDisciplinar = Matriz.IDGrupo
            newMatriz.CargaHorariaTotal = matrizExistente.CargaHorariaTotal
            newMatriz.Categoria = matrizExistente.Categoria
            newMatriz.MostraDisciplinaNaPauta = True
            newMatriz.MostraEmRegistosAvaliacao = True
            newMatriz.DisciplinaActiva = True
            newMatriz.Ordem = matrizExistente.Ordem
            ' Saved before the child rows because they take newMatriz.Pk_MatrizCurricular as their
            ' foreign key.
            newMatriz.Save()

            Dim ccTipoDisciplinSecResultado As New CorrespondenciaTipoDisciplinasSecundario()
            ccTipoDisciplinSecResultado.Fk_MatrizCurricular = newMatriz.Pk_MatrizCurricular
            ccTipoDisciplinSecResultado.Fk_TipoDisciplina = Matriz.IDTipo
            ccTipoDisciplinSecResultado.Save()

            If Not ExameExistente.IsNew Then
               Dim NovoExame As New MatrizExame()
               NovoExame.Fk_MatrizCurricular = newMatriz.Pk_MatrizCurricular
               NovoExame.TemExame = ExameExistente.TemExame

               NovoExame.Save()
            End If

            For Each ccd As DistribuicaoCurricular In colDistribuicao
               Dim lDcNova As New DistribuicaoCurricular()
               lDcNova.Fk_MatrizCurricular = newMatriz.Pk_MatrizCurricular
               lDcNova.Fk_Escola = ccd.Fk_Escola
               lDcNova.Fk_Ano = ccd.Fk_Ano
               lDcNova.Ordem = ccd.Ordem
               ' Each copy takes evaluation type 2 whatever the source row had; school, year,
               ' order and hours come from the source.
               lDcNova.Fk_TipoAvaliacao = 2
               lDcNova.CargaHoraria = ccd.CargaHoraria
               lDcNova.Save()
            Next

            ' For target codes in this list with type 4, 5 or 6, the official course sharing the
            ' target's Codigo_Interno receives the same copy too, unless it already has a matrix
            ' row for this discipline, group and type. And evaluates both sides, neither of which
            ' has side effects.
            If curso.Codigo_Interno.IsIn(613, 614, 615, 616, 635, 636, 637, 638) And Matriz.IDTipo.IsIn(4, 5, 6) Then
               Dim CursoDestino As Curso = (From o As Curso In DB.Select.From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).IsEqualTo(curso.Codigo_Interno).And(Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteAsCollection(Of CursoCollection)() Select o).FirstOrDefault()
               Dim coll = DB.Select.From(MatrizCurricular.Schema).InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(CursoDestino.Pk_Curso).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(Matriz.IDDisciplina).And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(Matriz.IDGrupo).And(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(Matriz.IDTipo).ExecuteAsCollection(Of MatrizCurricularCollection)()
               ' This check also prevents a second copy when pkCurso is itself that official
               ' course, since the row saved above is found.
               If Not coll.Any() Then
                  Dim newMatrizCursoDestino As New MatrizCurricular()
                  newMatrizCursoDestino.Fk_Curso = CursoDestino.Pk_Curso
                  newMatrizCursoDestino.Fk_Disciplina = Matriz.IDDisciplina
                  newMatrizCursoDestino.Fk_GrupoOpcaoDisciplinar = Matriz.IDGrupo
                  newMatrizCursoDestino.CargaHorariaTotal = matrizExistente.CargaHorariaTotal
                  newMatrizCursoDestino.Categoria = matrizExistente.Categoria
                  newMatrizCursoDestino.MostraDisciplinaNaPauta = True
                  newMatrizCursoDestino.MostraEmRegistosAvaliacao = True
                  newMatrizCursoDestino.DisciplinaActiva = True
                  newMatrizCursoDestino.Ordem = matrizExistente.Ordem
                  newMatrizCursoDestino.Save()

                  Dim newCCTipoDisciplinasSecundario As New CorrespondenciaTipoDisciplinasSecundario()
                  newCCTipoDisciplinasSecundario.Fk_MatrizCurricular = newMatrizCursoDestino.Pk_MatrizCurricular
                  newCCTipoDisciplinasSecundario.Fk_TipoDisciplina = Matriz.IDTipo
                  newCCTipoDisciplinasSecundario.Save()

                  If Not ExameExistente.IsNew Then
                     Dim NovoExame As New MatrizExame()
                     NovoExame.Fk_MatrizCurricular = newMatrizCursoDestino.Pk_MatrizCurricular
                     NovoExame.TemExame = ExameExistente.TemExame

                     NovoExame.Save()
                  End If

                  For Each ccd As DistribuicaoCurricular In colDistribuicao
                     Dim lDcNova As New DistribuicaoCurricular()
                     lDcNova.Fk_MatrizCurricular = newMatrizCursoDestino.Pk_MatrizCurricular
                     lDcNova.Fk_Escola = ccd.Fk_Escola
                     lDcNova.Fk_Ano = ccd.Fk_Ano
                     lDcNova.Ordem = ccd.Ordem
                     lDcNova.Fk_TipoAvaliacao = 2
                     lDcNova.CargaHoraria = ccd.CargaHoraria
                     lDcNova.Save()
                  Next

               End If
            End If
         Else
            If ccSaoOfertaDL55 Then
               ' The new row slots in right after the course's last type-6 row: if that Ordem is
               ' 7, rows 8 to 12 shift to 9 to 13 and the new row takes 8. With ultimaOrdem 0,
               ' every row with positive Ordem shifts and the new one takes 1.
               Dim ultimaOrdem As Integer = SQL.Q(BdItem.Serviços, "select max(ordem) from c_matrizcurricular join C_CorrespondenciaTipoDisciplinasSecundario on PK_MatrizCurricular = Fk_MatrizCurricular where FK_Curso = @pkCurso and Fk_TipoDisciplina = 6", SQL.Parameter("pkCurso", pkCurso)).FirstCell(Of Integer)(0)
               ' The shift runs before newMatriz is saved; otherwise the new row, whose Ordem
               ' exceeds ultimaOrdem, would be shifted as well.
               SQL.Q(BdItem.Serviços, "update C_MatrizCurricular set Ordem = (Ordem + 1) where FK_Curso = @pkCurso and Ordem > @ultimaOrdem", SQL.Parameter("pkCurso", pkCurso), SQL.Parameter("ultimaOrdem", ultimaOrdem))
               Dim newMatriz As New MatrizCurricular()
               newMatriz.Fk_Curso = pkCurso
               newMatriz.Fk_Disciplina = Matriz.IDDisciplina
               newMatriz.Fk_GrupoOpcaoDisciplinar = Matriz.IDGrupo
               newMatriz.CargaHorariaTotal = 3
               newMatriz.Categoria = "Específica"
               newMatriz.MostraDisciplinaNaPauta = True
               newMatriz.MostraEmRegistosAvaliacao = True
               newMatriz.DisciplinaActiva = True
               newMatriz.Ordem = ultimaOrdem + 1
               newMatriz.Save()

               Dim Cc As New CorrespondenciaTipoDisciplinasSecundario()
               Cc.Fk_MatrizCurricular = newMatriz.Pk_MatrizCurricular
               Cc.Fk_TipoDisciplina = 6
               Cc.Save()

               ' A single distribution row with school 1, year 16, order 1 and 4 hours, instead of
               ' copied values.
               Dim dc As New DistribuicaoCurricular()
               dc.Fk_MatrizCurricular = newMatriz.Pk_MatrizCurricular
               dc.Fk_Escola = 1
               dc.Fk_Ano = 16
               dc.Ordem = 1
               dc.Fk_TipoAvaliacao = 2
               dc.CargaHoraria = 4
               dc.Save()

               ' Only the pkCurso side receives a DisciplinaENE row; the official-course insertion
               ' below creates none.
               Dim newDisciplinaEne As New DisciplinaENE()
               newDisciplinaEne.Fk_Disciplina = Matriz.IDDisciplina
               newDisciplinaEne.Fk_TipoDisciplina = 6
               newDisciplinaEne.Fk_GrupoOpcaoDisciplinar = Matriz.IDGrupo
               newDisciplinaEne.Codigo = "N170"
               newDisciplinaEne.Save()

               ' The official course with the same Codigo_Interno gets the same insertion with
               ' CargaHorariaTotal 4 instead of 3, skipped when it already has this discipline and
               ' group as type 6; if pkCurso is that course, the row saved above is found and
               ' nothing is duplicated.
               Dim CursoDestino As Curso = DB.Select.From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).IsEqualTo(curso.Codigo_Interno).And(Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteSingle(Of Curso)()
               Dim coll = DB.Select.From(MatrizCurricular.Schema).InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(CursoDestino.Pk_Curso).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(Matriz.IDDisciplina).And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(Matriz.IDGrupo).And(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(6).ExecuteAsCollection(Of MatrizCurricularCollection)()
               If Not coll.Any() Then
                  ' Same shift-then-insert as above, computed on the official course's own Ordem
                  ' values.
                  Dim ultimaOrdemOficial As Integer = SQL.Q(BdItem.Serviços, "select max(ordem) from c_matrizcurricular join C_CorrespondenciaTipoDisciplinasSecundario on PK_MatrizCurricular = Fk_MatrizCurricular where FK_Curso = @Pk_Curso and Fk_TipoDisciplina = 6", SQL.Parameter("Pk_Curso", CursoDestino.Pk_Curso)).FirstCell(Of Integer)(0)
                  SQL.Q(BdItem.Serviços, "update C_MatrizCurricular set Ordem = (Ordem + 1) where FK_Curso = @Pk_Curso and Ordem > @ultimaOrdemOficial", SQL.Parameter("Pk_Curso", CursoDestino.Pk_Curso), SQL.Parameter("ultimaOrdemOficial", ultimaOrdemOficial))
                  Dim newMatrizCursoDestino As New MatrizCurricular()
                  newMatrizCursoDestino.Fk_Curso = CursoDestino.Pk_Curso
                  newMatrizCursoDestino.Fk_Disciplina = Matriz.IDDisciplina
                  newMatrizCursoDestino.Fk_GrupoOpcaoDisciplinar = Matriz.IDGrupo
                  newMatrizCursoDestino.CargaHorariaTotal = 4
                  newMatrizCursoDestino.Categoria = "Específica"
                  newMatrizCursoDestino.MostraDisciplinaNaPauta = True
                  newMatrizCursoDestino.MostraEmRegistosAvaliacao = True
                  newMatrizCursoDestino.DisciplinaActiva = True
                  newMatrizCursoDestino.Ordem = ultimaOrdemOficial + 1
                  newMatrizCursoDestino.Save()

                  Dim newCCTipoDisciplinasSecundario As New CorrespondenciaTipoDisciplinasSecundario()
                  newCCTipoDisciplinasSecundario.Fk_MatrizCurricular = newMatrizCursoDestino.Pk_MatrizCurricular
                  newCCTipoDisciplinasSecundario.Fk_TipoDisciplina = 6
                  newCCTipoDisciplinasSecundario.Save()

                  Dim newDistribuicaoCurricular As New DistribuicaoCurricular()
                  newDistribuicaoCurricular.Fk_MatrizCurricular = newMatrizCursoDestino.Pk_MatrizCurricular
                  newDistribuicaoCurricular.Fk_Escola = 1
                  newDistribuicaoCurricular.Fk_Ano = 16
                  newDistribuicaoCurricular.Ordem = 1
                  newDistribuicaoCurricular.Fk_TipoAvaliacao = 2
                  newDistribuicaoCurricular.CargaHoraria = 4
                  newDistribuicaoCurricular.Save()
               End If
            Else
               ' Without ccSaoOfertaDL55 the row goes after the course's highest Ordem and gets no
               ' type correspondence.
               Dim newMatriz As New MatrizCurricular()

               newMatriz.Fk_Curso = pkCurso
               newMatriz.Fk_Disciplina = Matriz.IDDisciplina
               newMatriz.Fk_GrupoOpcaoDisciplinar = Matriz.IDGrupo
               newMatriz.CargaHorariaTotal = 3
               newMatriz.Categoria = ""
               newMatriz.MostraDisciplinaNaPauta = True
               newMatriz.MostraEmRegistosAvaliacao = True
               newMatriz.DisciplinaActiva = True
               newMatriz.Ordem = GetOrdem(pkCurso)
               newMatriz.Save()

               ' Three rows for years 14, 15 and 16 with Ordem 1, 2 and 3 (n - 13) and one hour
               ' each.
               For n As Integer = 14 To 16
                  Dim newDistribuicaoCurricular As New DistribuicaoCurricular()
                  newDistribuicaoCurricular.Fk_MatrizCurricular = newMatriz.Pk_MatrizCurricular
                  newDistribuicaoCurricular.Fk_Escola = 1
                  newDistribuicaoCurricular.Fk_Ano = n
                  newDistribuicaoCurricular.Ordem = n - 13
                  newDistribuicaoCurricular.Fk_TipoAvaliacao = 2
                  newDistribuicaoCurricular.CargaHoraria = 1
                  newDistribuicaoCurricular.Save()
               Next
            End If
         End If

      Next

      Return lMatrizes

   End Function

   ''' <summary>
   ''' Finds matrix rows of the official course with the given Codigo_Interno matching discipline,
   ''' group and type, and returns the distribution rows of the first match only. An empty list
   ''' means no match, which decides in GravaMatrizEDistribuicao between copying and creating.
   ''' </summary>
   Public Function DaDistribuicaoCurricular(codInterno As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As List(Of DistribuicaoCurricular)
      Dim coll = DB.Select.From(MatrizCurricular.Schema) _
              .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
              .InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
              .Where(Curso.Columns.Codigo_Interno).IsEqualTo(codInterno).And(Curso.Columns.CursoOficial).IsNotEqualTo(0) _
              .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
              .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo) _
              .And(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(idTipo) _
              .ExecuteAsCollection(Of MatrizCurricularCollection)

      If coll.Count = 0 Then
         Return New List(Of DistribuicaoCurricular)
      End If

      Return New DistribuicaoCurricularCollection().Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular, coll.First.Pk_MatrizCurricular).Load().ToList()
   End Function

   ''' <summary>
   ''' Loads every matrix row of the course and takes the maximum Ordem in memory.
   ''' </summary>
   Private Function GetOrdem(idCurso As Integer) As Integer
      Dim coll As MatrizCurricularCollection = New MatrizCurricularCollection().Where(MatrizCurricular.Columns.Fk_Curso, idCurso).Load()
      ' A course with no curriculum rows yet gets 1. Example: a highest Ordem of 12 gives 13.
      Return coll.Select(Function(x) x.Ordem).DefaultIfEmpty(0).Max() + 1
   End Function

   ''' <summary>
   ''' Item1 carries a confirmation question for a duplicate and Item2 an information message after
   ''' reactivation; both empty means the discipline and group are not yet in the course.
   ''' </summary>
   Public Function VerificaSeDisciplinaJaExiste(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idCurso As Integer) As Tuple(Of String, String)
      Dim resultMatriz As New List(Of MatrizCurricular)
      ' idTipo is not part of this query, so a row with the same discipline and group but another
      ' type still counts as existing.
      resultMatriz = DB.Select().From(MatrizCurricular.Schema).Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo).And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).ExecuteAsCollection(Of MatrizCurricularCollection).ToList()
      If resultMatriz.Count = 0 Then
         Return New Tuple(Of String, String)("", "")
      End If

      ' The query already filtered on idGrupo, so Find returns the first row, the same one whose
      ' type correspondence is read next.
      Dim res = resultMatriz.Find(Function(x) x.Fk_GrupoOpcaoDisciplinar = idGrupo)
      If res IsNot Nothing Then
         Dim correspondenciaTipo As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, resultMatriz.First.Pk_MatrizCurricular)
         ' Reactivation happens only for an inactive row whose type matches idTipo; an active row
         ' or a different type falls through to the confirmation question.
         If correspondenciaTipo IsNot Nothing AndAlso correspondenciaTipo.Fk_TipoDisciplina = idTipo AndAlso res.Fk_GrupoOpcaoDisciplinar = idGrupo AndAlso res.DisciplinaActiva = False Then
            res.DisciplinaActiva = True
            res.Save()
            Return New Tuple(Of String, String)("", "A disciplina que selecionou ja se encontrava no curso como inativa, e foi alterada para activa.")
         End If
      End If
      Return New Tuple(Of String, String)("A disciplina que está a introduzir já se encontra na listagem de disciplinas do curso, tem a certeza que pretende adicionar a disciplina?", "")
   End Function

End Class
