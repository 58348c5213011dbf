' Reads and writes school-year records (AnoLectivo) and their numbered lesson slots
' (AnoLectivoTempoLectivo) through SubSonic queries and active-record objects.
' GravaDadosAnoLectivo saves a year's period dates, flags and minutes, then passes the slot rows
' to GravaTemposLectivos. DaListaTemposLectivos supplies an in-memory default set of 20 slots when
' a year has none, and the DataSet reader reuses it. Activation clears Activo on every year of a
' school and then sets it on the chosen one, which DaPKAnoLectivoActivo later reads back. Some
' lookups find a year by Ano alone and others also filter by school; missing records give
' fallbacks such as 0, 45, 90 or "00:00".
Imports System.Data
Imports SubSonic

Namespace DAL


  Partial Public Class AnoLectivoService


    ''' <summary>
    ''' Returns a two-item list holding the earliest and latest date found among the start and end
    ''' dates of the requested periods (1 to 3). For example, periods {2, 3} gather P2 start, P2
    ''' end, P3 start and P3 end, and the result is their Min and Max.
    ''' </summary>
    Public Function DaDataMinimaMaximaPeriodos(ByVal periodos As List(Of Integer), ByVal anoLectivo As Integer) As List(Of DateTime)
      ' The query is fixed to the school whose key is 1, whatever school the caller works with.
      Dim anoL As AnoLectivo = DB.Select.From(BriteRix.DAL.AnoLectivo.Schema).Where(BriteRix.DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(1).And(BriteRix.DAL.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo).ExecuteSingle(Of AnoLectivo)()

      If anoL Is Nothing Then
        ' When the year does not exist, both items are today's date with no time part.
        Return {Now.Date, Now.Date}.ToList
      End If

      Dim listaDatas As New Dictionary(Of Integer, DateTime())
      listaDatas.Add(1, {anoL.P1DataInicio, anoL.P1DataFim})
      listaDatas.Add(2, {anoL.P2DataInicio, anoL.P2DataFim})
      listaDatas.Add(3, {anoL.P3DataInicio, anoL.P3DataFim})

      Dim listaDatasFiltradas As New List(Of DateTime)

      For Each periodo In periodos
        ' A period number other than 1, 2 or 3 has no dictionary key and throws. An empty periods
        ' list leaves the date list empty, so the Min call below throws.
        listaDatasFiltradas.AddRange(listaDatas(periodo))
      Next

      Return {listaDatasFiltradas.Min, listaDatasFiltradas.Max}.ToList

    End Function

    Public Function DaListaAnosLectivos(ByVal IDEscola As Integer) As DataSet
      ' Newest year first, because the rows are sorted by Ano in descending order.
      Return DB.Select.From(AnoLectivo.Schema).Where(AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderDesc(AnoLectivo.Columns.Ano).ExecuteDataSet()
    End Function


    ''' <summary>
    ''' Creates or updates the year row for this school and year, then saves any slot rows passed in
    ''' DSTempos, and returns the year's primary key.
    ''' </summary>
    Public Function GravaDadosAnoLectivo(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal NumMinutosTempoLet As Double, ByVal Periodo As Integer, _
                                       ByVal Inicio1 As String, ByVal Fim1 As String, _
                                        ByVal Inicio2 As String, ByVal Fim2 As String, _
                                        ByVal Inicio3 As String, ByVal Fim3 As String, _
                                       ByVal DisponivelPConsulta As Boolean, ByVal PublicarNotas1P As Boolean, _
                                       ByVal PublicarNotas2P As Boolean, ByVal PublicarNotas3P As Boolean, ByVal DSTempos As DataSet, ByVal BloquearNotasPelaAssiduidade As Boolean, _
                                       ByVal ValorMinimoAssiduidadeParaNotas As Double, _
                                       ByVal UtilizadorLOG As String) As Integer

      Dim PK_Ano As Integer = 0
      ' For a new year, the minutes-per-slot value is inherited from the year before, loaded by
      ' Ano alone. It falls back to 45 when that year is missing or has no value.
      Dim NumMinutosTempoLetivo As Double = 45
      Dim AnoTempoLetivoAnterior As New AnoLectivo(AnoLectivo.Columns.Ano, Ano - 1)
      If Not AnoTempoLetivoAnterior.IsNew Then
        If AnoTempoLetivoAnterior.NumMinutosTempoLetivoHasValue Then
          NumMinutosTempoLetivo = AnoTempoLetivoAnterior.NumMinutosTempoLetivo
        End If

      End If


      Dim PKSQL As DataSet = DB.Select(AnoLectivo.Columns.Pk_AnoLectivo).From(AnoLectivo.Schema).Where(AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(AnoLectivo.Columns.Ano).IsEqualTo(Ano).ExecuteDataSet()

      If PKSQL.Tables(0).Rows.Count = 0 Then
        PK_Ano = 0
      Else
        ' The existing key turns the constructor below into a load of that row; a key of 0 gives a
        ' new object.
        PK_Ano = PKSQL.Tables(0).Rows(0)(0)
      End If

      Dim NovoAno As New AnoLectivo(PK_Ano)

      If NovoAno.IsNew Then
        NovoAno.Ano = Ano
        NovoAno.Fk_Escola = IDEscola
        ' The display label is the year, a slash and the last two digits of the next year. For
        ' example, Ano 1234 gives Mid("1235", 3, 2) = "35", so the label is "1234/35".
        NovoAno.AnoLectivoX = Ano & "/" & Mid(Ano + 1, 3, 2)
        NovoAno.Activo = False
        NovoAno.NumMinutosTempoLetivo = NumMinutosTempoLetivo
      Else
        ' Only existing years take the NumMinutosTempoLet argument; new years ignore it and use
        ' the inherited value from above.
        NovoAno.NumMinutosTempoLetivo = NumMinutosTempoLet

      End If

      NovoAno.PeriodoActivo = Periodo

      ' In each of these six blocks, an empty string clears the matching date by setting its
      ' HasValue flag to False. Any other text is converted with UtilService.CDateMinha.
      If Inicio1 = "" Then
        NovoAno.P1DataInicioHasValue = False
      Else
        NovoAno.P1DataInicio = UtilService.CDateMinha(Inicio1)
      End If
      If Fim1 = "" Then
        NovoAno.P1DataFimHasValue = False
      Else
        NovoAno.P1DataFim = UtilService.CDateMinha(Fim1)
      End If
      If Inicio2 = "" Then
        NovoAno.P2DataInicioHasValue = False
      Else
        NovoAno.P2DataInicio = UtilService.CDateMinha(Inicio2)
      End If
      If Fim2 = "" Then
        NovoAno.P2DataFimHasValue = False
      Else
        NovoAno.P2DataFim = UtilService.CDateMinha(Fim2)
      End If
      If Inicio3 = "" Then
        NovoAno.P3DataInicioHasValue = False
      Else
        NovoAno.P3DataInicio = UtilService.CDateMinha(Inicio3)
      End If
      If Fim3 = "" Then
        NovoAno.P3DataFimHasValue = False
      Else
        NovoAno.P3DataFim = UtilService.CDateMinha(Fim3)
      End If

      NovoAno.DisponivelParaConsulta = DisponivelPConsulta
      NovoAno.PublicarNotas1P = PublicarNotas1P
      NovoAno.PublicarNotas2P = PublicarNotas2P
      NovoAno.PublicarNotas3P = PublicarNotas3P

      NovoAno.BloquearNotasPelaAssiduidade = BloquearNotasPelaAssiduidade
      NovoAno.ValorMinimoAssiduidadeParaNotas = ValorMinimoAssiduidadeParaNotas
      ' Saving comes before the slots so that a newly inserted year has its Pk_AnoLectivo when the
      ' slots are linked to it.
      NovoAno.Save(UtilizadorLOG)

      If Not DSTempos Is Nothing Then
        Dim Listatempos As New List(Of BriteRix.DALDTOs.DTOTemposLectivos)

        For Each row As DataRow In DSTempos.Tables(0).Rows

          ' Each row must carry these five columns with non-null values; CInt and CStr fail on
          ' DBNull.
          Listatempos.Add(New BriteRix.DALDTOs.DTOTemposLectivos(CInt(row("PK_AnoLectivoTempoLectivo")), CInt(row("FK_AnoLectivo")), CInt(row("Tempo")), CStr(row("HoraInicio")), CStr(row("HoraTermo"))))
        Next

        GravaTemposLectivos(NovoAno.Pk_AnoLectivo, Listatempos, UtilizadorLOG)
      End If

      Return NovoAno.Pk_AnoLectivo
    End Function

    ''' <summary>
    ''' Writes each slot DTO as an AnoLectivoTempoLectivo row. A DTO key of 0, as in the defaults
    ''' from DaListaTemposLectivos, creates a new row; any other key updates the existing row.
    ''' </summary>
    Public Sub GravaTemposLectivos(ByVal PKAnoLectivo As Integer, ByVal Lista As List(Of BriteRix.DALDTOs.DTOTemposLectivos), ByVal UtilizadorLOG As String)

      For Each row As BriteRix.DALDTOs.DTOTemposLectivos In Lista

        Dim tempo As New AnoLectivoTempoLectivo(row.PK_AnoLectivoTempoLectivo)

        Dim Inicio As String = ""
        Dim Fim As String = ""
        ' A time of exactly two spaces followed by a colon is stored as an empty string. The end
        ' time gets the same treatment.
        If row.HoraInicio = "  :" Then
          Inicio = ""
        Else
          Inicio = row.HoraInicio
        End If
        If row.HoraTermo = "  :" Then
          Fim = ""
        Else
          Fim = row.HoraTermo
        End If


        ' The year link always comes from PKAnoLectivo, overriding whatever FK_AnoLectivo the DTO
        ' holds.
        tempo.Fk_AnoLectivo = PKAnoLectivo
        tempo.Tempo = row.Tempo
        tempo.HoraInicio = Inicio
        tempo.HoraTermo = Fim

        tempo.Save(UtilizadorLOG)

      Next

    End Sub

    ''' <summary>
    ''' Loads every year of the school, clears Activo on each and saves it, then sets Activo on the
    ''' year whose Ano matches and writes a log entry.
    ''' </summary>
    Public Sub ActivarAnoLectivo(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal EnderecoIP As String, ByVal UtilizadorLOG As String)
      Dim Pk_Ano As Integer = 0
      Dim PKSQL As DataSet = DB.Select.From(AnoLectivo.Schema).Where(AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(AnoLectivo.Columns.Ano).ExecuteDataSet()

      For Each row As DataRow In PKSQL.Tables(0).Rows
        Dim TodosAnos As New AnoLectivo(row(AnoLectivo.Columns.Pk_AnoLectivo))

        ' Pk_Ano keeps the key of the matching year; it stays 0 when no year of the school matches
        ' Ano.
        If TodosAnos.Ano = Ano Then Pk_Ano = TodosAnos.Pk_AnoLectivo

        TodosAnos.Activo = False
        TodosAnos.Save()

      Next

      Dim NovoAno As New AnoLectivo(Pk_Ano)


      NovoAno.Activo = True
      NovoAno.Save()

      Dim OLog As New LogService
      ' The + binds tighter than the &, so Ano 1234 logs "Ativou o Ano Letivo 1234/1235 no
      ' Servidor".
      OLog.SaveLog("ATIVOU ANO LETIVO SERVIDOR", EnderecoIP, "Ativou o Ano Letivo " & Ano & "/" & Ano + 1 & " no Servidor", "", Nothing, UtilizadorLOG)


    End Sub

    ''' <summary>
    ''' Sets the active period on the school's row for the given year. Nothing is changed when no
    ''' row is found or the key reads as 0.
    ''' </summary>
    Public Sub ActivarPeriodoLectivo(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Periodo As Integer)
      Dim PKSQL As DataSet = Nothing
      Dim Pk_Ano As Integer = 0
      Dim UtilTry As New UtilService

      PKSQL = DB.Select(AnoLectivo.Columns.Pk_AnoLectivo).From(AnoLectivo.Schema).Where(AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(AnoLectivo.Columns.Ano).IsEqualTo(Ano).OrderAsc(AnoLectivo.Columns.Ano).ExecuteDataSet()
      If PKSQL.Tables(0).Rows.Count <> 0 Then

        ' TryGetValue is given 0 as its fallback; a result of 0 ends the method before any save.
        Pk_Ano = UtilTry.TryGetValue(Of Integer)(PKSQL.Tables(0).Rows(0)("Pk_AnoLectivo"), 0)
        If Pk_Ano = 0 Then Exit Sub


        Dim NovoAno As New AnoLectivo(Pk_Ano)

        NovoAno.PeriodoActivo = Periodo
        NovoAno.Save()

      End If


    End Sub

    ''' <summary>
    ''' Returns the highest Ano stored for the school. The query takes MAX(Ano) grouped by school
    ''' and is filtered to one school, so it yields at most one row.
    ''' </summary>
    Public Function DaUltimoAnoLectivo(ByVal IDEscola As Integer) As Integer

      Dim PKSQL As DataSet

      PKSQL = DB.Select(New Aggregate(AnoLectivo.AnoColumn, "Ano", AggregateFunction.Max), New Aggregate(AnoLectivo.Fk_EscolaColumn, AggregateFunction.GroupBy)).From(AnoLectivo.Schema).Where(AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()


      If PKSQL.Tables(0).Rows.Count <> 0 Then
        DaUltimoAnoLectivo = PKSQL.Tables(0).Rows(0)(0)
      Else
        ' With no rows for the school, the previous calendar year is returned.
        DaUltimoAnoLectivo = Now.Year - 1

      End If

    End Function

    ''' <summary>
    ''' Resolves the year's key by Ano alone, not by school, and then delegates to
    ''' DaListaTemposLectivos.
    ''' </summary>
    Public Function DaListaTemposLectivosByAnoLectivo(ByVal AnoLectivo As Integer) As List(Of DALDTOs.DTOTemposLectivos)

      Dim IDAnoLectivo As Integer = New Briterix.DAL.AnoLectivo(Briterix.DAL.AnoLectivo.Columns.Ano, AnoLectivo).Pk_AnoLectivo()

      Return DaListaTemposLectivos(IDAnoLectivo)

    End Function

    ''' <summary>
    ''' Returns the slot DTOs stored for a year key. When none are stored, it returns 20 unsaved
    ''' defaults with key 0 instead.
    ''' </summary>
    Public Function DaListaTemposLectivos(ByVal IDAnoLectivo As Integer) As List(Of DALDTOs.DTOTemposLectivos)
      Dim DSTempoLectivo As DataSet = DB.Select.From(AnoLectivoTempoLectivo.Schema).Where(AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo).IsEqualTo(IDAnoLectivo).ExecuteDataSet

      If DSTempoLectivo.Tables(0).Rows.Count = 0 Then
        'Adicionamos um de Cada
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 1, "08:20", "09:05")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 2, "09:05", "09:50")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 3, "10:10", "10:55")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 4, "10:55", "11:40")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 5, "11:50", "12:35")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 6, "12:35", "13:20")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 7, "13:25", "14:10")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 8, "14:10", "14:55")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 9, "15:05", "15:50")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 10, "15:50", "16:35")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 11, "16:50", "17:35")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 12, "17:35", "18:20")

        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 13, "", "")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 14, "", "")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 15, "", "")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 16, "", "")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 17, "", "")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 18, "", "")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 19, "", "")
        DSTempoLectivo.Tables(0).Rows.Add(0, IDAnoLectivo, 20, "", "")

        ' AcceptChanges marks the defaults as unchanged rows. Nothing is written to the database
        ' here; the defaults only become stored rows once they go through GravaTemposLectivos.
        DSTempoLectivo.AcceptChanges()

      End If
      Dim ListaTemposLectivos As New List(Of BriteRix.DALDTOs.DTOTemposLectivos)

      For Each row As DataRow In DSTempoLectivo.Tables(0).Rows

        ListaTemposLectivos.Add(New BriteRix.DALDTOs.DTOTemposLectivos(CInt(row("PK_AnoLectivoTempoLectivo")), CInt(row("FK_AnoLectivo")), CInt(row("Tempo")), CStr(row("HoraInicio")), CStr(row("HoraTermo"))))
      Next

      Return ListaTemposLectivos

    End Function

    ''' <summary>
    ''' Rebuilds the DTO list from DaListaTemposLectivos as a DataSet with one typed table. The
    ''' column names match those read back in GravaDadosAnoLectivo, so the result can return there
    ''' as DSTempos.
    ''' </summary>
    Public Function DaListaTemposLectivosDataSet(ByVal IDAnoLectivo As Integer) As DataSet
      Dim DtSTemposLectivos As New DataTable

      DtSTemposLectivos.Columns.Add("PK_AnoLectivoTempoLectivo", GetType(Integer))
      DtSTemposLectivos.Columns.Add("FK_AnoLectivo", GetType(Integer))
      DtSTemposLectivos.Columns.Add("Tempo", GetType(Integer))
      DtSTemposLectivos.Columns.Add("HoraInicio", GetType(String))
      DtSTemposLectivos.Columns.Add("HoraTermo", GetType(String))
      DtSTemposLectivos.AcceptChanges()

      Dim ListaTemposLectivos As List(Of DALDTOs.DTOTemposLectivos) = DaListaTemposLectivos(IDAnoLectivo)

      For Each tempo In ListaTemposLectivos

        DtSTemposLectivos.Rows.Add(tempo.PK_AnoLectivoTempoLectivo, tempo.FK_AnoLectivo, tempo.Tempo, tempo.HoraInicio, tempo.HoraTermo)

      Next
      Dim DSTempoLectivo As New DataSet
      DSTempoLectivo.Tables.Add(DtSTemposLectivos)

      Return DSTempoLectivo

    End Function

    ''' <summary>
    ''' Returns only the key and Tempo of the school's slots for that year that have both a start
    ''' and an end time.
    ''' </summary>
    Public Function DaListaTemposLectivosComHoras(ByVal IDEscola As Integer, ByVal Anolectivo As Integer) As DataSet
      Dim DSTemposLectivos As DataSet

      DSTemposLectivos = DB.Select(AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo, AnoLectivoTempoLectivo.Columns.Tempo).From(AnoLectivoTempoLectivo.Schema).InnerJoin(BriteRix.DAL.AnoLectivo.Pk_AnoLectivoColumn, AnoLectivoTempoLectivo.Fk_AnoLectivoColumn) _
     .Where(BriteRix.DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
     .And(BriteRix.DAL.AnoLectivo.Columns.Ano).IsEqualTo(Anolectivo) _
     .And(AnoLectivoTempoLectivo.Columns.HoraInicio).NotLike("") _
   .And(AnoLectivoTempoLectivo.Columns.HoraTermo).NotLike("") _
     .ExecuteDataSet()

      Return DSTemposLectivos

    End Function

    ''' <summary>
    ''' Returns the key of the first row the school has marked Activo, or 0 when there is none.
    ''' </summary>
    Public Function DaPKAnoLectivoActivo(ByVal IDEscola As Integer) As Integer

      Dim PKSQL As DataSet = Nothing
      PKSQL = DB.Select(AnoLectivo.Columns.Pk_AnoLectivo).From(AnoLectivo.Schema).Where(AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(AnoLectivo.Columns.Activo).IsEqualTo(True).ExecuteDataSet()

      If PKSQL.Tables(0).Rows.Count <> 0 Then
        Return PKSQL.Tables(0).Rows(0)(0)
      End If

      Return 0

    End Function

    ''' <summary>
    ''' Returns the year's key for the school, or 0 when that year does not exist.
    ''' </summary>
    Public Function DaPKAnoLectivoAno(ByVal IDEscola As Integer, ByVal Ano As Integer) As Integer

      Dim PKSQL As DataSet = Nothing
      PKSQL = DB.Select(AnoLectivo.Columns.Pk_AnoLectivo).From(AnoLectivo.Schema).Where(AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(AnoLectivo.Columns.Ano).IsEqualTo(Ano).ExecuteDataSet()

      If PKSQL.Tables(0).Rows.Count <> 0 Then
        Return PKSQL.Tables(0).Rows(0)(0)
      End If

      Return 0

    End Function

    ''' <summary>
    ''' Finds a slot's key through the join to its year, matching school, year and slot number. It
    ''' returns 0 when there is no match.
    ''' </summary>
    Public Function DaPKTempoLectivo(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Tempo As Integer) As Integer
      Dim PKSQL As DataSet = Nothing

      PKSQL = DB.Select(Briterix.DAL.AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo).From(Briterix.DAL.AnoLectivoTempoLectivo.Schema) _
        .InnerJoin(Briterix.DAL.AnoLectivo.Pk_AnoLectivoColumn, Briterix.DAL.AnoLectivoTempoLectivo.Fk_AnoLectivoColumn) _
        .Where(Briterix.DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Briterix.DAL.AnoLectivo.Columns.Ano).IsEqualTo(AnoLectivo).And(Briterix.DAL.AnoLectivoTempoLectivo.Columns.Tempo).IsEqualTo(Tempo).ExecuteDataSet()

      If PKSQL.Tables(0).Rows.Count <> 0 Then
        Return PKSQL.Tables(0).Rows(0)(0)
      End If

      Return 0

    End Function

    ''' <summary>
    ''' Returns a two-item list with the start and end time of one slot, found through the school,
    ''' year and slot number.
    ''' </summary>
    Public Function DaHoraInicioFimTempoLectivo(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Tempo As Integer) As List(Of String)
      Dim PKSQL As DataSet = Nothing


      Dim Lista As New List(Of String)
      ' Both items start as "00:00" and keep that value when the slot is missing or a time column
      ' is NULL.
      Lista.Add("00:00")
      Lista.Add("00:00")

      PKSQL = DB.Select(Briterix.DAL.AnoLectivoTempoLectivo.Columns.HoraInicio, Briterix.DAL.AnoLectivoTempoLectivo.Columns.HoraTermo).From(Briterix.DAL.AnoLectivoTempoLectivo.Schema) _
          .InnerJoin(Briterix.DAL.AnoLectivo.Pk_AnoLectivoColumn, Briterix.DAL.AnoLectivoTempoLectivo.Fk_AnoLectivoColumn) _
          .Where(Briterix.DAL.AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Briterix.DAL.AnoLectivo.Columns.Ano).IsEqualTo(AnoLectivo).And(Briterix.DAL.AnoLectivoTempoLectivo.Columns.Tempo).IsEqualTo(Tempo).ExecuteDataSet()

      If PKSQL.Tables(0).Rows.Count <> 0 Then
        If PKSQL.Tables(0).Rows(0)(0) IsNot DBNull.Value Then Lista.Item(0) = PKSQL.Tables(0).Rows(0)(0)
        If PKSQL.Tables(0).Rows(0)(1) IsNot DBNull.Value Then Lista.Item(1) = PKSQL.Tables(0).Rows(0)(1)

      End If

      Return Lista

    End Function


    ''' <summary>
    ''' Same two-item result as the overload above, but the slot is loaded by its own key. Stored
    ''' values are copied as they are, so an empty time comes back as an empty string rather than
    ''' "00:00".
    ''' </summary>
    Public Function DaHoraInicioFimTempoLectivo(ByVal IDTempoLectivo As Integer) As List(Of String)

      Dim Lista As New List(Of String)
      Lista.Add("00:00")
      Lista.Add("00:00")


      Dim TempoLectivo As New AnoLectivoTempoLectivo(IDTempoLectivo)

      If Not TempoLectivo.IsNew Then
        Lista.Item(0) = TempoLectivo.HoraInicio
        Lista.Item(1) = TempoLectivo.HoraTermo
      End If

      Return Lista

    End Function

    ''' <summary>
    ''' True when the date falls in any period of the year, with the year found by Ano alone.
    ''' Periods lacking a start or end date are skipped, and a missing year gives False.
    ''' </summary>
    Public Function CheckDataDentroLimitesPeriodos(ByVal AnoLetivo As Integer, ByVal Data As Date) As Boolean


      Dim AnoLetivoBD As New AnoLectivo(AnoLectivo.Columns.Ano, AnoLetivo)

      If AnoLetivoBD.IsNew Then Return False

      If AnoLetivoBD.P1DataInicioHasValue And AnoLetivoBD.P1DataFimHasValue Then
        ' Bounds are inclusive and compared by date only. For example, with P1 ending on day 10, a
        ' time of 23:59 on day 10 still counts as inside.
        If Data.Date >= AnoLetivoBD.P1DataInicio.Date And Data.Date <= AnoLetivoBD.P1DataFim.Date Then Return True
      End If

      If AnoLetivoBD.P2DataInicioHasValue And AnoLetivoBD.P2DataFimHasValue Then
        If Data.Date >= AnoLetivoBD.P2DataInicio.Date And Data.Date <= AnoLetivoBD.P2DataFim.Date Then Return True
      End If

      If AnoLetivoBD.P3DataInicioHasValue And AnoLetivoBD.P3DataFimHasValue Then
        If Data.Date >= AnoLetivoBD.P3DataInicio.Date And Data.Date <= AnoLetivoBD.P3DataFim.Date Then Return True
      End If

      Return False

    End Function

    ''' <summary>
    ''' Lists only the period dates that have values, in the order P1 start, P1 end, P2 start, P2
    ''' end, P3 start, P3 end. The list holds 0 to 6 items, so a missing date shifts the positions
    ''' of all later ones.
    ''' </summary>
    Public Function GetDatasPeriodos(ByVal AnoLetivo As Integer) As List(Of Date)

      Dim ListaDatas As New List(Of Date)

      Dim AnoLetivoBD As New AnoLectivo(AnoLectivo.Columns.Ano, AnoLetivo)

      If AnoLetivoBD.IsNew Then Return ListaDatas

      If AnoLetivoBD.P1DataInicioHasValue Then
        ListaDatas.Add(AnoLetivoBD.P1DataInicio)
      End If

      If AnoLetivoBD.P1DataFimHasValue Then
        ListaDatas.Add(AnoLetivoBD.P1DataFim)
      End If

      If AnoLetivoBD.P2DataInicioHasValue Then
        ListaDatas.Add(AnoLetivoBD.P2DataInicio)
      End If

      If AnoLetivoBD.P2DataFimHasValue Then
        ListaDatas.Add(AnoLetivoBD.P2DataFim)
      End If

      If AnoLetivoBD.P3DataInicioHasValue Then
        ListaDatas.Add(AnoLetivoBD.P3DataInicio)
      End If

      If AnoLetivoBD.P3DataFimHasValue Then
        ListaDatas.Add(AnoLetivoBD.P3DataFim)
      End If

      Return ListaDatas


    End Function

    ''' <summary>
    ''' Returns True only when the year exists and its BloquearNotasPelaAssiduidade column holds
    ''' True; a missing year or a NULL value gives False.
    ''' </summary>
    Public Function CheckBloquearNotasPelaAssiduidade(ByVal AnoLetivo As Integer) As Boolean

      Dim AnoLetivoBD As New AnoLectivo(AnoLectivo.Columns.Ano, AnoLetivo)

      If AnoLetivoBD.IsNew Then Return False

      If AnoLetivoBD.BloquearNotasPelaAssiduidadeHasValue Then
        If AnoLetivoBD.BloquearNotasPelaAssiduidade Then Return True
      End If

      Return False

    End Function

    ''' <summary>
    ''' Returns the stored minimum attendance value, or 90 when the year is missing or the value is
    ''' NULL.
    ''' </summary>
    Public Function GetValorMinimoAssiduidadeParaBloquearNotas(ByVal AnoLetivo As Integer) As Double

      Dim AnoLetivoBD As New AnoLectivo(AnoLectivo.Columns.Ano, AnoLetivo)

      If AnoLetivoBD.IsNew Then Return 90

      If AnoLetivoBD.ValorMinimoAssiduidadeParaNotasHasValue Then Return AnoLetivoBD.ValorMinimoAssiduidadeParaNotas

      Return 90

    End Function

    ''' <summary>
    ''' Returns the stored minutes per slot, or 45 when the year is missing or the value is NULL.
    ''' This is the same default GravaDadosAnoLectivo uses for new years.
    ''' </summary>
    Public Function GetNumMinutosTempoLetivo(ByVal AnoLetivo As Integer) As Double

      Dim AnoLetivoBD As New AnoLectivo(AnoLectivo.Columns.Ano, AnoLetivo)

      If AnoLetivoBD.IsNew Then Return 45

      If AnoLetivoBD.NumMinutosTempoLetivoHasValue Then Return AnoLetivoBD.NumMinutosTempoLetivo

      Return 45

    End Function


  End Class


End Namespace
