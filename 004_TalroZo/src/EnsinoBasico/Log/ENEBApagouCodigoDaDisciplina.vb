' Reads the log records of ENEB code removals from disciplines and turns them into the same DTOLog
' entries used for saved codes. It can then reuse ENEBGravouCodigoNaDisciplina's shared helpers.
' GetLog walks each log type that ListarTipos returns for its LogType and parses each record's
' payload as a JSON list of removed associations. It keeps the entries whose record date passes
' the date filter, then hands them to PreencheEFiltraResultados for course and discipline data and
' text filtering.
Imports TalroZo.EnsinoBasico.Log.API
Imports InovarDal.DALENSINOBASICO
Imports ServiceStack.Text
Imports ServiceStack

Namespace EnsinoBasico.Log
''' <summary> Log que indica que foi removido um código ENEB de uma Disciplina. </summary>
Friend Class ENEBApagouCodigoDaDisciplina : Implements ILogType

   Public Overridable ReadOnly Property LogType As Tipo
      Get
         Return Tipo.ApagaCodigosDeDisciplinaENEB
      End Get
   End Property

   Public ReadOnly Property Filters As Filtro()
      Get
         Return New Filtro() {Filtro.Curso, Filtro.Disciplina, Filtro.IntervaloDatas}
      End Get
   End Property

   Public Function GetLog(query As Data) As IEnumerable(Of I) Implements ILogType.GetLog
      Dim registosEneb As New List(Of ENEBGravouCodigoNaDisciplina.DTOLog)

      With New LogService("", "")
         For Each tipoLog As String In ListarTipos(Me.LogType)
            For Each registo As LogService.LogItem In .GetLogWithDetails(tipoLog)

               Dim json As String = registo.Obj.ToString()
               ' The payload may carry extra text after a \::\ separator, so only the part before
               ' the first separator is parsed as JSON; without a separator the whole string is
               ' parsed.
               If json.Contains("\::\") Then json = json.Split(New String() {"\::\"}, StringSplitOptions.None)(0)
               Dim lista = json.FromJson(Of List(Of DisciplinasENEB))()
               ' A record whose parsed list is Nothing or empty contributes no entries.
               If lista Is Nothing OrElse lista.Count = 0 Then Continue For

               ' One record can hold several removed associations, and each becomes its own entry
               ' sharing the record's CreatedBy, CreatedOn and IP.
               For Each obj As DisciplinasENEB In lista

                  Dim item = New ENEBGravouCodigoNaDisciplina.DTOLog With {
                              .CreatedBy = registo.CreatedBy,
                              .CreatedOn = registo.CreatedOn,
                              .IP = registo.IP
                           }
                  item.Data = New ENEBGravouCodigoNaDisciplina.DTO()
                  item.Data.AAssociacaoENEB.IdDisciplinaENEB = obj.Pk_DisciplinasENEB
                  item.Data.AAssociacaoENEB.Codigo = obj.Codigo
                  item.Data.AAssociacaoENEB.IdMatrizCurricular = obj.Fk_MatrizCurricular
                  item.Data.AAssociacaoENEB.CreatedOn = obj.CreatedOn
                  item.Data.AAssociacaoENEB.CreatedBy = obj.CreatedBy
                  item.Data.AAssociacaoENEB.ModifiedOn = obj.ModifiedOn
                  item.Data.AAssociacaoENEB.ModifiedBy = obj.ModifiedBy

                  ' The date test uses the log record's CreatedOn, not the association's, so all
                  ' entries from one record are kept or dropped together.
                  Dim podeAdicionar = ENEBGravouCodigoNaDisciplina.IsMatch(query.DataDe, query.DataAte, registo.CreatedOn)
                  If Not podeAdicionar Then Continue For

                  registosEneb.Add(item)

               Next
            Next
         Next
      End With

      Return ENEBGravouCodigoNaDisciplina.PreencheEFiltraResultados(registosEneb, query)

   End Function
End Class
End Namespace
