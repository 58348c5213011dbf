' Builds the log of ENEB codes saved against disciplines and holds the helpers that the removal
' log reuses. GetLog reads typed DisciplinasENEB records for each log type, turns each into a
' DTOLog and keeps those whose record date passes the date filter. PreencheEFiltraResultados then
' loads course and discipline data for the referenced curricular matrices in batches, fills each
' entry and applies the course and discipline text filters. The IsMatch overloads carry out the
' date and text tests, and an unset filter matches everything.
Imports TalroZo.EnsinoBasico.Log.API
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Collections.Dictionaries
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.StringExt
Imports TalroZo.GLOBAL_
Imports ServiceStack.Text
Namespace EnsinoBasico.Log
''' <summary> Log que indica que foi Gravado um código ENEB a uma Disciplina </summary>
Friend Class ENEBGravouCodigoNaDisciplina : Implements ILogType
   Public Overridable ReadOnly Property LogType As Tipo
      Get
         Return Tipo.GravaCodigosDeDisciplinasENEB
      End Get
   End Property
   Public ReadOnly Property Filters As Filtro()
      Get
         Return New Filtro() {Filtro.Curso, Filtro.Disciplina, Filtro.IntervaloDatas}
      End Get
   End Property
   Public Function GetLog(query As Data) As IEnumerable(Of I) Implements ILogType.GetLog
      Dim log As New List(Of DTOLog)
      With New LogService("", "")
         For Each tipoLog As String In ListarTipos(Me.LogType)
            For Each registo As LogService.LogItem In .GetLogAsSubSonicWithDetails(Of DisciplinasENEB)(tipoLog)
               Dim obj As DisciplinasENEB = registo.Obj
               ' A record whose object has a zero primary key is skipped.
               If obj.Pk_DisciplinasENEB = 0 Then Continue For
               Dim item As New DTOLog With {
                  .CreatedBy = registo.CreatedBy,
                  .CreatedOn = registo.CreatedOn,
                  .IP = registo.IP
               }
               item.Data = New DTO
               item.Data.AAssociacaoENEB.IdDisciplinaENEB = obj.Pk_DisciplinasENEB
               item.Data.AAssociacaoENEB.Codigo = obj.Codigo
               item.Data.AAssociacaoENEB.IdMatrizCurricular = obj.Fk_MatrizCurricular
               item.Data.AAssociacaoENEB.CreatedOn = obj.CreatedOn
               item.Data.AAssociacaoENEB.CreatedBy = obj.CreatedBy
               item.Data.AAssociacaoENEB.ModifiedOn = obj.ModifiedOn
               item.Data.AAssociacaoENEB.ModifiedBy = obj.ModifiedBy
               ' The date filter uses the log record's timestamp; when the query has no valid date
               ' range, every record passes.
               Dim podeAdicionar = IsMatch(query.DataDe, query.DataAte, registo.CreatedOn)
               If Not podeAdicionar Then Continue For
               log.Add(item)
            Next
         Next
      End With
      Return PreencheEFiltraResultados(log, query)
   End Function
   ''' <summary>
   ''' Fills the given entries in place and returns only those passing the course and discipline
   ''' filters. An entry whose matrix is not found keeps blank course and discipline fields, so it
   ''' passes only when both text filters are empty.
   ''' </summary>
   Friend Shared Function PreencheEFiltraResultados(registosEneb As List(Of DTOLog), query As Data) As List(Of I)
      Dim util As New UtilService
      Dim returnLista As New List(Of I)
      Dim hashMC As New Dictionary(Of Int32, MatrizCurricularHelper)
      ' Built as a lambda so each batch starts from a fresh select joining matrix, course and
      ' discipline; the selected columns correspond to MatrizCurricularHelper's properties.
      Dim sqlMatrizes = Function() DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular, Curso.Columns.Pk_Curso,
                                     Curso.Columns.DecretoLei, Curso.Columns.Nome, Curso.Columns.AnoLectivoInicio,
                                     Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso,
                                     MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
                     .From(MatrizCurricular.Schema) _
                     .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                     .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn)
      Dim allIds = registosEneb.Select(Function(r) r.Data.AAssociacaoENEB.IdMatrizCurricular).Distinct()
      ' Ids go to the IN clause in chunks from GetSplittedList with a size of 2000 rather than in
      ' a single query.
      For Each _ids In util.GetSplittedList(allIds, 2000)
         Dim listaMC = sqlMatrizes().Where(MatrizCurricular.Columns.Pk_MatrizCurricular).In(_ids).ExecuteTypedList(Of MatrizCurricularHelper)
         For Each matriz In listaMC
            ' A repeated matrix key overwrites the earlier row.
            hashMC(matriz.PK_MatrizCurricular) = matriz
         Next
      Next
      ' Option-group designations are looked up once for all loaded matrices rather than per
      ' entry.
      Dim hashGOD = UtilService.HashGrupoOpcaoDisciplinar(hashMC.Values.Select(Function(x) x.FK_GrupoOpcaoDisciplinar))
      For Each registo In registosEneb
         Dim matriz = hashMC.Try(registo.Data.AAssociacaoENEB.IdMatrizCurricular, Nothing)
         If matriz IsNot Nothing Then
            registo.Data.ADisciplina.IdDisciplina = matriz.PK_Disciplina
            registo.Data.ADisciplina.NomeDisciplina = matriz.NomeExtenso
            registo.Data.ADisciplina.IdGrupoOpcaoDisciplinar = matriz.FK_GrupoOpcaoDisciplinar
            ' A discipline in an option group gets the group's designation appended, so name X
            ' with designation Y becomes X (Y), and the discipline filter also searches that text.
            If matriz.FK_GrupoOpcaoDisciplinar <> 0 AndAlso hashGOD.ContainsKey(matriz.FK_GrupoOpcaoDisciplinar) Then
               registo.Data.ADisciplina.NomeDisciplina &= String.Concat(" (",
                                                                        hashGOD(matriz.FK_GrupoOpcaoDisciplinar).Designacao,
                                                                        ")")
            End If
            registo.Data.OCurso.IdCurso = matriz.PK_Curso
            registo.Data.OCurso.DecretoLei = matriz.DecretoLei
            registo.Data.OCurso.Nome = matriz.Nome
            registo.Data.OCurso.AnoLectivoInicio = matriz.AnoLectivoInicio
         End If
         ' The course filter succeeds when the query text occurs in either the course name or its
         ' decree-law.
         Dim cursoAprovado As Boolean = IsMatch(query.Curso, registo.Data.OCurso.Nome) OrElse IsMatch(query.Curso, registo.Data.OCurso.DecretoLei)
         Dim disciplinaAprovada As Boolean = IsMatch(query.Disciplina, registo.Data.ADisciplina.NomeDisciplina)
         If cursoAprovado AndAlso disciplinaAprovada Then returnLista.Add(registo)
      Next
      Return returnLista
   End Function
   ''' <summary>
   ''' Returns False only when a valid range is set and the log period neither starts inside it,
   ''' ends inside it nor spans it. For a query of 1 to 31 January and only logDe of 5 February,
   ''' nothing lies inside and logAte is missing, so the result is False. For logDe 20 December and
   ''' logAte 10 February, both lie outside but span the range, so the result is True.
   ''' </summary>
   Friend Shared Function IsMatch(queryDe As Date, queryAte As Date, logDe As Date?, Optional logAte As Date? = Nothing) As Boolean
      ' A year of 1900 or earlier, as in Date's default value, counts as no date filter, and both
      ' ends must be set for filtering to apply.
      Dim temDatas As Boolean = queryDe.Year > 1900 AndAlso queryAte.Year > 1900
      Dim estaNoIntervalo = Function(dia As Date?) dia.HasValue AndAlso dia.Value.Date.IsBetween(queryDe.Date, queryAte.Date)
      If temDatas AndAlso
         Not estaNoIntervalo(logDe) AndAlso
         Not estaNoIntervalo(logAte) AndAlso
         (Not logDe.HasValue OrElse Not logAte.HasValue OrElse
          logDe.Value.Date >= queryAte.Date OrElse logAte.Value.Date <= queryDe.Date) Then Return False
      Return True
   End Function
   ''' <summary>
   ''' Both sides are compared after NormComp2; a blank query matches any text, while a set query
   ''' never matches a blank log value.
   ''' </summary>
   Friend Shared Function IsMatch(query As String, log As String) As Boolean
      Dim temFiltro As Boolean = Not query.NullOrWhiteSpace
      Dim contem = Function(texto As String) Not texto.NullOrWhiteSpace AndAlso texto.NormComp2.Contains(query.NormComp2)
      If temFiltro AndAlso contem(log) Then Return True
      Return Not temFiltro
   End Function
   Class DTOLog : Implements I
      Friend Property Data As DTO = New DTO
      Public Property CreatedBy As String Implements I.CreatedBy
      Public Property CreatedOn As Date Implements I.CreatedOn
      ''' <summary>
      ''' Gives a one-line summary such as Curso: D (N), Disciplina: X, Código ENEB: C from the
      ''' filled DTO.
      ''' </summary>
      Public Function FriendlyID() As String Implements I.FriendlyID
         Return String.Join(", ",
                            "Curso: " & Data.OCurso.DecretoLei & " (" & Data.OCurso.Nome & ")",
                            "Disciplina: " & Data.ADisciplina.NomeDisciplina,
                            "Código ENEB: " & Data.AAssociacaoENEB.Codigo)
      End Function
      Public Function PrettyPrint() As String Implements I.PrettyPrint
         ' ServiceStack's Dump renders the whole DTO, including parts left unfilled, as readable
         ' text.
         Return Data.Dump()
      End Function
      ''' <summary> Endereço IP </summary>
      Property IP As String Implements I.IP
   End Class

   ''' <summary>
   ''' All three parts are created with the DTO, so callers assign their fields without null checks.
   ''' </summary>
   Friend Class DTO
      Property OCurso As New DTO.Curso
      Property ADisciplina As New DTO.Disciplina
      Property AAssociacaoENEB As New DTO.ENEB()

      Class Curso
         Property IdCurso As Int32
         Property Nome As String
         Property DecretoLei As String
         Property AnoLectivoInicio As Int32
      End Class

      Class Disciplina
         Property IdDisciplina As Int32
         Property NomeDisciplina As String
         Property IdGrupoOpcaoDisciplinar As Int32
      End Class
      Class ENEB : Inherits BaseDTO
         Property IdDisciplinaENEB As Double
         Property Codigo As String
         Property IdMatrizCurricular As Int32
      End Class
   End Class

   Private Class MatrizCurricularHelper
      Property PK_MatrizCurricular As Integer
      Property PK_Curso As Integer
      Property DecretoLei As String
      Property Nome As String
      Property AnoLectivoInicio As Integer
      Property PK_Disciplina As Integer
      Property NomeExtenso As String
      Property FK_GrupoOpcaoDisciplinar As Integer
   End Class
End Class
End Namespace
