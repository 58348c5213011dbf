' Writes and queries curriculum-matrix data for secondary courses through SubSonic query builders
' over the DALENSINOBASICO tables. A MatrizCurricular row links a discipline and option group to a
' course. A CorrespondenciaTipoDisciplinasSecundario row tags that row with a discipline type, and
' DistribuicaoCurricular rows give its hours per school year. The query methods supply ordering
' values and duplicate checks, while GravaListaDisciplinasNoCurso inserts all three kinds of row,
' saving the matrix row first because the others point to its key.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports System.Collections.Generic
Imports SubSonic
Imports TalroZo.EnsinoSecundario
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
	Public Class CursoArtisticosService

    Public Function DaProximaOrdemComponente(ByVal idTipo As Integer, ByVal idCurso As Integer) As Integer
      ' Takes the maximum Ordem across the whole course; its only use is as the argument to
      ' FirstCell in the type-filtered query below.
      Dim ordem As Integer = DALENSINOBASICO.DB.Select("MAX(" & DALENSINOBASICO.MatrizCurricular.Columns.Ordem & ")").From(DALENSINOBASICO.MatrizCurricular.Schema).Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).ExecuteDataSet.Tables(0).FirstCell(Of Integer)(0)

      Dim proximaordem As Integer
      ' Takes the maximum Ordem among this course's matrix rows tagged with idTipo; the value is
      ' returned as is, with no increment applied.
      proximaordem = DALENSINOBASICO.DB.Select("MAX(" & DALENSINOBASICO.MatrizCurricular.Columns.Ordem & ")").From(DALENSINOBASICO.MatrizCurricular.Schema) _
            .InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
            .And(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(idTipo) _
            .ExecuteDataSet.Tables(0).FirstCell(ordem)

      Return proximaordem
    End Function

    Public Function VerificaDisciplinaExiste(idCurso As Integer, idDisciplina As Integer, idTipo As Integer, idGrupo As Integer) As Boolean
      Dim rows As Data.DataTable
      ' Any row matching the course, discipline, option group and type together makes the result
      ' True.
      rows = DALENSINOBASICO.DB.Select() _
                .From(DALENSINOBASICO.MatrizCurricular.Schema) _
            .InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
            .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo) _
            .And(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(idTipo) _
            .ExecuteDataSet.Tables(0)

      If rows.Rows.Count > 0 Then Return True
      Return False
    End Function

    Public Function GetIdOficialCurso(idCurso As Integer) As Integer
      Dim curso As New DALENSINOBASICO.Curso(idCurso)
      ' Finds the course row that shares this course's Codigo_Interno and has CursoOficial = 1. If
      ' none exists, FirstOrDefault yields Nothing and reading Pk_Curso raises an exception.
      Dim cursoVersaoOficial As DALENSINOBASICO.Curso = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Curso.Schema).Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(curso.Codigo_Interno).And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsEqualTo(1).ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)().FirstOrDefault
      Return cursoVersaoOficial.Pk_Curso
    End Function

    Public Sub GravaListaDisciplinasNoCurso(ListaDisciplinas As List(Of MatrizOficial), idEscola As Integer, fkCurso As Integer, idTipoDisciplina As Integer, ordem As Integer)
      Dim curso As New DALENSINOBASICO.Curso(fkCurso)
      ' By default the discipline gets years 15 and 16 at 4 hours each. The listed codes add year
      ' 14 and drop to 2 hours, so code 644 gives years 14, 15 and 16 at 2 hours each.
      Dim listaAno As New List(Of Integer)(New Integer() {15, 16})
      Dim horas As Integer = 4
      If {344, 345, 346, 347, 643, 644, 645, 646}.Contains(curso.Codigo_Interno) Then
        listaAno.Add(14)
        horas = 2
      End If
      listaAno.Sort()
      Dim categoria As String = "Científica"
      If idTipoDisciplina = 26 Then
        categoria = "Técnica-Artística"
      End If

      ' Type 0 overrides everything above: three years at 1 hour each, an empty category, and no
      ' type-correspondence row later.
      If idTipoDisciplina = 0 Then
        listaAno = New List(Of Integer)(New Integer() {14, 15, 16})
        categoria = ""
        horas = 1
      End If
      For Each disc As MatrizOficial In ListaDisciplinas
        Dim novaOrdem As Integer = ordem
        Dim typeId As Integer = idTipoDisciplina
        Dim CargasOut As New List(Of DistribuicaoCurricular)
        ' Mode -100 copies a discipline from another course. The ordem, type and category come
        ' from the source matrix row, and First raises an exception if the source has no loads.
        If idTipoDisciplina = -100 Then
          'aqui, carrega da versão na BD
          CargasOut = (New AdicaoDisciplinasDeOutrosCursosService).DaDistribuicaoCurricular(disc.CodCurso, disc.IDDisciplina, disc.IDGrupo, disc.IDTipo)
          Dim base As New MatrizCurricular(CargasOut.First.Fk_MatrizCurricular)
          novaOrdem = base.Ordem
          typeId = disc.IDTipo
          categoria = base.Categoria
        End If
        Dim grid As New MatrizCurricular
        grid.CargaHorariaTotal = 0
        grid.Categoria = categoria
        grid.ComplementoCurricular = False
        grid.DisciplinaActiva = True
        grid.Fk_Curso = fkCurso
        grid.Fk_Disciplina = disc.IDDisciplina
        grid.Fk_GrupoOpcaoDisciplinar = disc.IDGrupo
        grid.MostraDisciplinaNaPauta = True
        grid.Ordem = novaOrdem
        grid.SubCategoria = ""
        grid.MostraEmRegistosAvaliacao = True
        ' Saving here gives grid its Pk_MatrizCurricular, which the correspondence and load rows
        ' below need.
        grid.Save()

        If typeId <> 0 Then
          Dim correspondencia As New CorrespondenciaTipoDisciplinasSecundario
          correspondencia.Fk_MatrizCurricular = grid.Pk_MatrizCurricular
          correspondencia.Fk_TipoDisciplina = typeId
          correspondencia.Save()
        End If

        If idTipoDisciplina = -100 Then

          ' idTipoDisciplina ==  -100 Vamos copiar
          For Each carga As DistribuicaoCurricular In CargasOut
            ' Hours, year and order are copied from the source row, while the school and
            ' assessment type 2 are set for the target.
            Dim c As New DistribuicaoCurricular
            c.CargaHoraria = carga.CargaHoraria
            c.Fk_Ano = carga.Fk_Ano
            c.Fk_Escola = idEscola
            c.Fk_MatrizCurricular = grid.Pk_MatrizCurricular
            c.Fk_TipoAvaliacao = 2
            c.Ordem = carga.Ordem
            c.Save()
          Next
        Else

          For Each ano As Integer In listaAno
            Dim cargaCurr As New DistribuicaoCurricular
            cargaCurr.CargaHoraria = horas
            cargaCurr.Fk_Ano = ano
            cargaCurr.Fk_Escola = idEscola
            cargaCurr.Fk_MatrizCurricular = grid.Pk_MatrizCurricular
            cargaCurr.Fk_TipoAvaliacao = 2
            ' Maps each year to a position: 14→1, 15→2, 16→3.
            cargaCurr.Ordem = ano - 13
            cargaCurr.Save()
          Next
        End If

      Next
    End Sub

    Public Function VerificaSeCursoArtistico(ByVal idCurso As Integer) As Boolean
      Dim curso As New DALENSINOBASICO.Curso(idCurso)
      ' Checks only the Artisticos table, so common artistic codes such as 486 return False.
      Return CodigosCursoSecundario.IsArtistico(curso.Codigo_Interno)
    End Function
  End Class
End Namespace
