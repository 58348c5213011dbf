' Manages a school's economic years and their child rows: initial balances per sector, quarters
' and months. The read methods build DTOAnoEconomico objects from SubSonic queries.
' SaveAnoEconomico writes a DTO back: it saves the year first so its key can be stamped on the
' child rows, then clears the active flag on the school's other years. CreateNovoAnoEconomico
' rolls a school into a new year in a fixed order: sectors and sector availability, the year row,
' months, zeroed sector balances, quarters, computed opening balances, and then, depending on the
' accounting flag and the year, copies of open Encargo and RelacaoNecessidade rows. When
' accounting is in use, copied records are also written through ComunicacaoContabilidadeService
' and logged as copies.
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports Rows = MilaLia.Core.Extensions.Data.DataRows
Imports InovarDal
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports ContabilidadeDAL.DAL
Imports SubSonic
Imports MilaLia.Core.Extensions

Namespace SASE
    ''' <summary>
    ''' Holds no state between calls. Each method opens its own queries or active-record objects, so
    ''' callers can create an instance per use.
    ''' </summary>
    Public Class AnoEconomicoService
        ''' <summary>
        ''' Returns every economic year of the school, newest first, each with its sector balances,
        ''' quarters and months attached. Each year costs three further queries, one per child list.
        ''' </summary>
        Public Function GetListaAnosEconomicos(ByVal IDEscola As Integer) As List(Of DALDTOsSASE.DTOAnoEconomico)
            Dim listAE As New List(Of DALDTOsSASE.DTOAnoEconomico)
            Dim dsSC As DataSet = DB.Select().From(DALSASE.AnoEconomico.Schema).Where(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderDesc(DALSASE.AnoEconomico.Columns.AnoEconomicoX).ExecuteDataSet
            ' A school with no years at all is seeded with two default years (previous and
            ' current) before the list is built, so callers normally never see an empty result.
            If dsSC.Tables(0).Rows.Count = 0 Then
                CheckNaoTemAnosEconomicos(IDEscola)
                ' The same query is run again because the first DataSet was read before
                ' CheckNaoTemAnosEconomicos inserted the seeded rows.
                dsSC = DB.Select().From(DALSASE.AnoEconomico.Schema).Where(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderDesc(DALSASE.AnoEconomico.Columns.AnoEconomicoX).ExecuteDataSet
            End If
            Dim U As New TalroZo.GLOBAL_.UtilService
            For Each dr As DataRow In dsSC.Tables(0).Rows
                Dim PKAnoEconomico As Integer = dr.Item("PK_AnoEconomico")
                Dim listSI As List(Of DTOAnoEconomicoSaldoInicial) = GetAnoEconomicoSaldoInicialSectores(PKAnoEconomico)
                Dim listTrimestres As List(Of DTOAnoEconomicoTrimestre) = GetAnoEconomicoTrimestres(PKAnoEconomico)
                Dim listMeses As List(Of DTOAnoEconomicoMes) = GetAnoEconomicoMeses(PKAnoEconomico)
                ' Debit and credit balances go through TryGetValue with a default of 0, so null
                ' columns become 0.0. The other balance columns are passed as raw items and must
                ' be non-null.
                listAE.Add(New DALDTOsSASE.DTOAnoEconomico(PKAnoEconomico, dr.Item("AnoEconomico"), CBool(dr.Item("Activo")), dr.Item("SaldoInicialDeposito"), dr.Item("SaldoInicialNumerario"), dr.Item("SaldoInicialTotal"), listSI, listTrimestres, listMeses, U.TryGetValue(Of Double)(dr.Item("SaldoInicialDebito"), 0), U.TryGetValue(Of Double)(dr.Item("SaldoInicialCredito"), 0)))
            Next
            Return listAE
        End Function
        ''' <summary>
        ''' Lists the initial-balance rows of one year joined to their Sector, so each DTO carries
        ''' the sector description and type next to the stored value. The inner join drops balance
        ''' rows whose sector no longer exists.
        ''' </summary>
        Public Function GetAnoEconomicoSaldoInicialSectores(ByVal IDAnoEconomico As Integer) As List(Of DALDTOsSASE.DTOAnoEconomicoSaldoInicial)
            Dim listSaldos As New List(Of DALDTOsSASE.DTOAnoEconomicoSaldoInicial)
            Dim selectcolumns() As String = {DALSASE.AnoEconomicoSaldoInicial.Columns.Pk_AnoEconomicoSaldoInicial, DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_Sector, DALSASE.AnoEconomicoSaldoInicial.Columns.Valor, DALSASE.Sector.Columns.DescricaoSector, DALSASE.Sector.Columns.TipoSector}
            Dim dsSC As DataSet = DB.Select(selectcolumns).From(DALSASE.AnoEconomicoSaldoInicial.Schema).InnerJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.AnoEconomicoSaldoInicial.Fk_SectorColumn).Where(DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_AnoEconomico).IsEqualTo(IDAnoEconomico).ExecuteDataSet
            For Each dr As DataRow In dsSC.Tables(0).Rows
                listSaldos.Add(New DALDTOsSASE.DTOAnoEconomicoSaldoInicial(dr.Item("Pk_AnoEconomicoSaldoInicial"), dr.Item("FK_Sector"), dr.Item("DescricaoSector"), dr.Item("TipoSector"), dr.Item("Valor")))
            Next
            Return listSaldos
        End Function
        ''' <summary>
        ''' Returns the year's initial balances keyed by sector, with some sector keys merged into
        ''' one bucket. Only sectors known to SetoresService.GetDicTipoSector are kept; any other
        ''' sector key is skipped silently.
        ''' </summary>
        Public Function GetDicAnoEconomicoSaldoInicialSectores(ByVal IDAnoEconomico As Integer) As Dictionary(Of Integer, Double)
            Dim dic = New Dictionary(Of Integer, Double)
            Dim dicTipoSector = New SetoresService().GetDicTipoSector()
            ' DISTINCT applies to the pair (Fk_Sector, Valor). Two balance rows with the same
            ' sector and the same value therefore count once, while the same sector with different
            ' values counts for each value.
            Dim dt = DB.Select("DISTINCT " + DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_Sector, DALSASE.AnoEconomicoSaldoInicial.Columns.Valor) _
                        .From(DALSASE.AnoEconomicoSaldoInicial.Schema) _
                        .Where(DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_AnoEconomico).IsEqualTo(IDAnoEconomico) _
                        .ExecuteDataSet().Tables(0)
            ' Null cells are replaced before reading, and the Try calls below also fall back to 0,
            ' so a null sector becomes key 0. That key is kept only if the type dictionary
            ' contains it.
            dt.UnNullify()
            For Each row As DataRow In dt.Rows
                Dim piFkSector As Integer = row.Try("Fk_Sector", 0)
                Dim pValor As Double = row.Try("Valor", CDbl(0))
                If dicTipoSector.ContainsKey(piFkSector) Then
                    Dim piTipoSector = dicTipoSector(piFkSector)
                    ' The key is remapped after the dictionary check, so a merged sector must
                    ' itself appear in the type dictionary to be counted. Example: sector 4 with
                    ' 10 and sector 5 with 2.5 both land on key 2, which ends at 12.5.
                    If {1, 6}.Contains(piFkSector) Then piFkSector = 1
                    If {4, 5}.Contains(piFkSector) Then piFkSector = 2
                    If {24, 25}.Contains(piFkSector) Then piFkSector = 10
                    ' The first value for a key is stored as read. Only when a second row adds to
                    ' the same key is the running total rounded to two decimals by Arredonda.
                    If Not dic.ContainsKey(piFkSector) Then
                        dic.Add(piFkSector, pValor)
                    Else
                        dic(piFkSector) += pValor
                        dic(piFkSector) = TalroZo.GLOBAL_.UtilService.Arredonda(dic(piFkSector), 2)
                    End If
                End If
            Next
            Return dic
        End Function
        ''' <summary>
        ''' Climbs from an AnoEconomicoTrimestre key to its year and returns the year number itself
        ''' (for example 2020), not a key.
        ''' </summary>
        Public Function GetAnoEconomico(ByVal FKAnoEconomicoTrimestre As Integer) As Integer
            Dim AET As New DALSASE.AnoEconomicoTrimestre(FKAnoEconomicoTrimestre)
            Dim AE As New DALSASE.AnoEconomico(AET.Fk_AnoEconomico)
            Return AE.AnoEconomicoX
        End Function
        ''' <summary>
        ''' Lists the quarters of one year joined to the Trimestre table, sorted by the quarter's
        ''' TrimestreX value, so the order follows the quarter table rather than insertion order.
        ''' </summary>
        Public Function GetAnoEconomicoTrimestres(ByVal IDAnoEconomico As Integer) As List(Of DALDTOsSASE.DTOAnoEconomicoTrimestre)
            Dim listTri As New List(Of DALDTOsSASE.DTOAnoEconomicoTrimestre)
            Dim selectcolumns() As String = {DALSASE.AnoEconomicoTrimestre.Columns.Pk_AnoEconomicoTrimestre, DALSASE.AnoEconomicoTrimestre.Columns.Fk_Trimestre, DALSASE.AnoEconomicoTrimestre.Columns.Fk_Trimestre, DALSASE.AnoEconomicoTrimestre.Columns.Activo, DALSASE.AnoEconomicoTrimestre.Columns.Bloqueado, DALSASE.Trimestre.Columns.TrimestreX, DALSASE.Trimestre.Columns.Descricao}
            Dim dsSC As DataSet = DB.Select(selectcolumns).From(DALSASE.AnoEconomicoTrimestre.Schema).InnerJoin(DALSASE.Trimestre.Pk_TrimestreColumn, DALSASE.AnoEconomicoTrimestre.Fk_TrimestreColumn).Where(DALSASE.AnoEconomicoTrimestre.Columns.Fk_AnoEconomico).IsEqualTo(IDAnoEconomico).OrderAsc(DALSASE.Trimestre.Columns.TrimestreX).ExecuteDataSet
            For Each dr As DataRow In dsSC.Tables(0).Rows
                ' The final constructor argument is Fk_Trimestre again, read through Rows.Try with
                ' 0 as the default when the cell is missing or null.
                listTri.Add(New DALDTOsSASE.DTOAnoEconomicoTrimestre(dr.Item("Pk_AnoEconomicoTrimestre"), dr.Item("FK_Trimestre"), dr.Item("Descricao"), dr.Item("Activo"), dr.Item("Bloqueado"), Rows.Try(dr, DALSASE.AnoEconomicoTrimestre.Columns.Fk_Trimestre, 0)))
            Next
            Return listTri
        End Function
        ''' <summary>
        ''' Lists the month rows of one year sorted by month number. Each DTO also gets a display
        ''' name from UtilService.DaNomeMes, called with False.
        ''' </summary>
        Public Function GetAnoEconomicoMeses(ByVal IDAnoEconomico As Integer) As List(Of DALDTOsSASE.DTOAnoEconomicoMes)
            Dim listMes As New List(Of DALDTOsSASE.DTOAnoEconomicoMes)
            Dim dsSC As DataSet = DB.Select().From(DALSASE.AnoEconomicoMe.Schema).Where(DALSASE.AnoEconomicoMe.Columns.Fk_AnoEconomico).IsEqualTo(IDAnoEconomico).OrderAsc(DALSASE.AnoEconomicoMe.Columns.Mes).ExecuteDataSet
            Dim U As New TalroZo.GLOBAL_.UtilService
            For Each dr As DataRow In dsSC.Tables(0).Rows
                listMes.Add(New DALDTOsSASE.DTOAnoEconomicoMes(dr.Item("Pk_AnoEconomicoMes"), dr.Item("Mes"), U.DaNomeMes(dr.Item("Mes"), False), dr.Item("Bloqueado")))
            Next
            Return listMes
        End Function
        ''' <summary>
        ''' Returns the AnoEconomicoTrimestre key that links the given year key to the given quarter
        ''' key, exactly as passed. When no row matches, ExecuteScalar(Of Integer) yields 0.
        ''' </summary>
        Public Function GetPkAnoEconomicoTrimestreAnterior(idanoecomico As Integer, idtrimestre As Integer) As Integer
            Return DB.Select(DALSASE.AnoEconomicoTrimestre.Columns.Pk_AnoEconomicoTrimestre) _
                     .From(DALSASE.AnoEconomicoTrimestre.Schema) _
                     .Where(DALSASE.AnoEconomicoTrimestre.Columns.Fk_AnoEconomico).IsEqualTo(idanoecomico) _
                     .And(DALSASE.AnoEconomicoTrimestre.Columns.Fk_Trimestre).IsEqualTo(idtrimestre) _
                     .ExecuteScalar(Of Integer)()
        End Function
        ''' <summary>
        ''' Indexes the year's months by month number. Assignment through the indexer means a
        ''' repeated month number keeps the last row in ascending order instead of throwing.
        ''' </summary>
        Public Function GetDicAnoEconomicoMeses(ByVal IDAnoEconomico As Integer) As Dictionary(Of Integer, DALDTOsSASE.DTOAnoEconomicoMes)
            Dim dicMeses = New Dictionary(Of Integer, DALDTOsSASE.DTOAnoEconomicoMes)
            For Each dtoMes In GetAnoEconomicoMeses(IDAnoEconomico)
                dicMeses(dtoMes.Numero_Mes) = (dtoMes)
            Next
            Return dicMeses
        End Function
        ''' <summary>
        ''' Returns the key of the school's active year, or 0 when none is active. If several rows
        ''' are flagged active, the first one the database returns is used, since the query has no
        ''' ordering.
        ''' </summary>
        Public Function GetPKAnoEconomicoActivo(ByVal IDEscola As Integer) As Integer
            Dim dsSC As DataSet = DB.Select(DALSASE.AnoEconomico.Columns.Pk_AnoEconomico).From(DALSASE.AnoEconomico.Schema).Where(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALSASE.AnoEconomico.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet
            If dsSC.Tables(0).Rows.Count = 0 Then
                Return 0
            Else
                ' A null key is turned into 0 so callers can treat 0 as "no active year" in both
                ' cases.
                If dsSC.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                    Return 0
                Else
                    Return dsSC.Tables(0).Rows(0).Item(0)
                End If
            End If
        End Function
        ''' <summary>
        ''' Builds one DTO from the year row loaded by key plus its three child lists. Unlike
        ''' GetListaAnosEconomicos, the balances come straight from the active-record properties.
        ''' </summary>
        Public Function LoadAnoEconomico(ByVal IDAnoEconomico As Integer) As DALDTOsSASE.DTOAnoEconomico
            Dim AE As New DALSASE.AnoEconomico(IDAnoEconomico)
            Dim SIs As List(Of DALDTOsSASE.DTOAnoEconomicoSaldoInicial) = GetAnoEconomicoSaldoInicialSectores(IDAnoEconomico)
            Dim Trimestres As List(Of DALDTOsSASE.DTOAnoEconomicoTrimestre) = GetAnoEconomicoTrimestres(IDAnoEconomico)
            Dim Meses As List(Of DALDTOsSASE.DTOAnoEconomicoMes) = GetAnoEconomicoMeses(IDAnoEconomico)
            Dim DTO As New DALDTOsSASE.DTOAnoEconomico(IDAnoEconomico, AE.AnoEconomicoX, AE.Activo, AE.SaldoInicialDeposito, AE.SaldoInicialNumerario, AE.SaldoInicialTotal, SIs, Trimestres, Meses, AE.SaldoInicialDebito, AE.SaldoInicialCredito)
            Return DTO
        End Function
        ''' <summary>
        ''' Returns the key of the first active quarter link of a year, or 0 when none is active or
        ''' the value is null. The join to Trimestre only excludes links to quarters that do not
        ''' exist.
        ''' </summary>
        Public Function GetPKTrimestreActivo(ByVal IDAnoEconomico As Integer) As Integer
            Dim dsSC As DataSet = DB.Select(DALSASE.AnoEconomicoTrimestre.Columns.Pk_AnoEconomicoTrimestre).From(DALSASE.AnoEconomicoTrimestre.Schema).InnerJoin(DALSASE.Trimestre.Pk_TrimestreColumn, DALSASE.AnoEconomicoTrimestre.Fk_TrimestreColumn).Where(DALSASE.AnoEconomicoTrimestre.Columns.Fk_AnoEconomico).IsEqualTo(IDAnoEconomico).And(DALSASE.AnoEconomicoTrimestre.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet
            If dsSC.Tables(0).Rows.Count = 0 Then
                Return 0
            Else
                If dsSC.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                    Return 0
                Else
                    Return dsSC.Tables(0).Rows(0).Item(0)
                End If
            End If
        End Function
        ''' <summary>
        ''' Loads the Trimestre row by key and returns its description.
        ''' </summary>
        Public Function GetDescricaoTrimestrePorPK(ByVal idtrimestre As Integer) As String
            Return (New DALSASE.Trimestre(idtrimestre)).Descricao
        End Function

        ''' <summary>
        ''' Maps a month to a quarter number with uneven ranges: 1–3 give 1, 4–6 give 2, 7–8 give 3,
        ''' 9–12 give 4. Example: month 8 gives 3 and month 9 gives 4. Any value outside 1–12 falls
        ''' through to 0.
        ''' </summary>
        Public Function GetTrimestrePorMes(ByVal mes As Integer) As Integer
            Select Case mes
                Case 1, 2, 3 : Return 1
                Case 4, 5, 6 : Return 2
                Case 7, 8 : Return 3
                Case 9, 10, 11, 12 : Return 4
            End Select
            Return 0
        End Function
        ''' <summary>
        ''' Loads the AnoEconomicoTrimestre link to find its quarter key, then delegates to
        ''' GetMesesTrimestre. This relies on quarter keys 1–4 being the same numbers the month
        ''' mapping uses.
        ''' </summary>
        Public Function GetMesesPorAnoEconomicoTrimestre(ByVal idaet As Integer) As List(Of Integer)
            Dim t = (New DALSASE.AnoEconomicoTrimestre(idaet)).Fk_Trimestre
            Return GetMesesTrimestre(t)
        End Function
        ''' <summary>
        ''' Reverse of GetTrimestrePorMes: quarter 3 returns only July and August, and quarter 4
        ''' returns September through December.
        ''' </summary>
        Public Function GetMesesTrimestre(ByVal t As Integer) As List(Of Integer)
            Select Case t
                Case 1 : Return {1, 2, 3}.ToList()
                Case 2 : Return {4, 5, 6}.ToList()
                Case 3 : Return {7, 8}.ToList()
                Case 4 : Return {9, 10, 11, 12}.ToList()
                ' New Integer(0) {} creates a one-element array holding 0, so an unknown quarter
                ' yields the list {0}, not an empty list.
                Case Else : Return (New Integer(0) {}).ToList()
            End Select
        End Function
        ''' <summary>
        ''' Creates or updates a year and its children from a DTO. A DTO key of 0 leads to a new
        ''' row, because the active-record constructor loads nothing for that key.
        ''' </summary>
        Public Sub SaveAnoEconomico(ByVal IDEscola As Integer, ByVal DTO As DALDTOsSASE.DTOAnoEconomico)
            Dim AE As New DALSASE.AnoEconomico(DTO.PK_AnoEconomico)
            AE.Fk_Escola = IDEscola
            AE.AnoEconomicoX = DTO.Ano_Economico
            AE.Activo = DTO.Ano_Activo
            AE.SaldoInicialDeposito = DTO.SaldoInicial_Deposito
            AE.SaldoInicialNumerario = DTO.SaldoInicial_Numerario
            AE.SaldoInicialTotal = DTO.SaldoInicial_Total
            AE.SaldoInicialDebito = DTO.SaldoInicial_Debito
            AE.SaldoInicialCredito = DTO.SaldoInicial_Credito
            ' The year is saved before the children so that AE.Pk_AnoEconomico holds the generated
            ' key when inserting a new year. The child saves below stamp that key on every row.
            AE.Save()
            SaveAnoEconomicoSaldoInicialSectores(AE.Pk_AnoEconomico, DTO.SaldoInicial_Sectores)
            SaveAnoEconomicoTrimestre(AE.Pk_AnoEconomico, DTO.Ano_Trimestres)
            SaveAnoEconomicoMes(AE.Pk_AnoEconomico, DTO.Ano_Meses)
            ' This runs after the save so that the current year is excluded by key. When the saved
            ' year is active, every other year of the same school is deactivated, so at most one
            ' active year per school comes out of this path.
            If AE.Activo Then
                RemoveActivoDoAnoEconomico(IDEscola, AE.Pk_AnoEconomico)
            End If
        End Sub
        ''' <summary>
        ''' Writes each DTO balance row: key 0 inserts, any other key loads and updates. Rows that
        ''' exist in the database but are missing from the list are left untouched.
        ''' </summary>
        Public Sub SaveAnoEconomicoSaldoInicialSectores(ByVal IDAnoEconmico As Integer, ByVal DTO As List(Of DALDTOsSASE.DTOAnoEconomicoSaldoInicial))
            For Each itemSI As DALDTOsSASE.DTOAnoEconomicoSaldoInicial In DTO
                Dim SI As New DALSASE.AnoEconomicoSaldoInicial(itemSI.PK_AnoEconomicoSaldoInicial)
                SI.Fk_AnoEconomico = IDAnoEconmico
                SI.Fk_Sector = itemSI.FK_Sector
                SI.Valor = itemSI.Valor_SaldoInicial
                SI.Save()
            Next
        End Sub
        ''' <summary>
        ''' Same create-or-update pattern for quarter links, including the Activo and Bloqueado
        ''' flags. Rows absent from the list are not removed.
        ''' </summary>
        Public Sub SaveAnoEconomicoTrimestre(ByVal IDAnoEconmico As Integer, ByVal DTO As List(Of DALDTOsSASE.DTOAnoEconomicoTrimestre))
            For Each itemTri As DALDTOsSASE.DTOAnoEconomicoTrimestre In DTO
                Dim T As New DALSASE.AnoEconomicoTrimestre(itemTri.PK_AnoEconomicoTrimestre)
                T.Fk_AnoEconomico = IDAnoEconmico
                T.Fk_Trimestre = itemTri.FK_Trimestre
                T.Activo = itemTri.Trimestre_Activo
                T.Bloqueado = itemTri.Trimestre_Bloqueado
                T.Save()
            Next
        End Sub
        ''' <summary>
        ''' Same create-or-update pattern for month rows and their Bloqueado flag.
        ''' </summary>
        Public Sub SaveAnoEconomicoMes(ByVal IDAnoEconmico As Integer, ByVal DTO As List(Of DALDTOsSASE.DTOAnoEconomicoMes))
            For Each itemMes As DALDTOsSASE.DTOAnoEconomicoMes In DTO
                Dim M As New DALSASE.AnoEconomicoMe(itemMes.PK_AnoEconomicoMes)
                M.Fk_AnoEconomico = IDAnoEconmico
                M.Mes = itemMes.Numero_Mes
                M.Bloqueado = itemMes.Mes_Bloqueado
                M.Save()
            Next
        End Sub
        ''' <summary>
        ''' Loads and saves each of the school's other years one by one to set Activo to False, so
        ''' each year costs one load and one save.
        ''' </summary>
        Private Sub RemoveActivoDoAnoEconomico(ByVal IDEscola As Integer, ByVal IDAnoActivo As Integer)
            Dim dsSC As DataSet = DB.Select(DALSASE.AnoEconomico.Columns.Pk_AnoEconomico).From(DALSASE.AnoEconomico.Schema).Where(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALSASE.AnoEconomico.Columns.Pk_AnoEconomico).IsNotEqualTo(IDAnoActivo).ExecuteDataSet
            For Each dr As DataRow In dsSC.Tables(0).Rows
                Dim AE As New DALSASE.AnoEconomico(CInt(dr.Item("Pk_AnoEconomico")))
                AE.Activo = False
                AE.Save()
            Next
        End Sub
        ''' <summary>
        ''' Seeds a school with two years: the previous calendar year inactive and the current one
        ''' active. Saving the active one last leaves it as the school's only active year.
        ''' </summary>
        Public Sub CheckNaoTemAnosEconomicos(ByVal IDEscola As Integer)
            Dim listSaldos As New List(Of DALDTOsSASE.DTOAnoEconomicoSaldoInicial)
            Dim listTrimestres As New List(Of DALDTOsSASE.DTOAnoEconomicoTrimestre)
            Dim listMeses As New List(Of DALDTOsSASE.DTOAnoEconomicoMes)
            Dim DTOAnoEco As DALDTOsSASE.DTOAnoEconomico = Nothing

            Dim ds As New DataSet
            ' Only sectors whose TipoSector is in the fixed list are used. For each type, only the
            ' first sector the query returns gets a zero balance row, so the chosen sector depends
            ' on the database's row order.
            ds = DB.Select().From(DALSASE.Sector.Schema).Where(DALSASE.Sector.Columns.TipoSector).In(GetListaSectoresSaldoInicial()).ExecuteDataSet
            Dim listTips As New List(Of String)
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim tips As String = Rows.Try(dr, "TipoSector", "")
                If listTips.Contains(tips) Then Continue For
                listSaldos.Add(New DALDTOsSASE.DTOAnoEconomicoSaldoInicial(0, dr.Item("PK_Sector"), "", "", 0))
                listTips.Add(tips)
            Next
            ds = DB.Select().From(DALSASE.Trimestre.Schema).OrderAsc(DALSASE.Trimestre.Columns.TrimestreX).ExecuteDataSet
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Every Trimestre row gets an inactive, unlocked link with key 0, so each save
                ' inserts new links rather than updating.
                listTrimestres.Add(New DALDTOsSASE.DTOAnoEconomicoTrimestre(0, dr.Item("PK_Trimestre"), "", False, False, 0))
            Next
            Dim U As New TalroZo.GLOBAL_.UtilService
            For numMes As Integer = 1 To 12
                listMeses.Add(New DALDTOsSASE.DTOAnoEconomicoMes(0, numMes, U.DaNomeMes(numMes, False), False))
            Next
            ' Date.Now.Year is read on the local clock. The same three child lists are passed to
            ' both years; because every DTO key is 0, each save inserts its own copies.
            DTOAnoEco = New DALDTOsSASE.DTOAnoEconomico(0, Date.Now.Year - 1, False, 0.0, 0.0, 0.0, listSaldos, listTrimestres, listMeses, 0, 0)
            SaveAnoEconomico(IDEscola, DTOAnoEco)
            DTOAnoEco = New DALDTOsSASE.DTOAnoEconomico(0, Date.Now.Year, True, 0.0, 0.0, 0.0, listSaldos, listTrimestres, listMeses, 0, 0)
            SaveAnoEconomico(IDEscola, DTOAnoEco)
        End Sub
        ''' <summary>
        ''' The fixed set of TipoSector codes that get initial-balance rows. A new list is built on
        ''' every call, so callers may add to it freely.
        ''' </summary>
        Private Function GetListaSectoresSaldoInicial() As List(Of String)
            Dim listTips As New List(Of String)
            listTips.Add("A")
            listTips.Add("AEB")
            listTips.Add("AEDM")
            listTips.Add("AEA")
            listTips.Add("B")
            listTips.Add("L")
            listTips.Add("P")
            listTips.Add("R")
            listTips.Add("SA")
            listTips.Add("SP")
            listTips.Add("T")
            listTips.Add("AEL")
            listTips.Add("AEME")
            listTips.Add("AEACV")
            Return listTips
        End Function
        ''' <summary>
        ''' Year-dependent variant: from 2019 on, the code "AEDT" is added. The Contains check
        ''' guards against a duplicate if the base list ever includes it.
        ''' </summary>
        Private Function GetListaSectoresSaldoInicial(AnoEconomico As Integer) As List(Of String)
            Dim listTips = GetListaSectoresSaldoInicial()
            If AnoEconomico >= 2019 And Not listTips.Contains("AEDT") Then listTips.Add("AEDT")
            Return listTips
        End Function
        ''' <summary>
        ''' Returns True when the school has an active year other than the given one, for example to
        ''' warn before activating a second year.
        ''' </summary>
        Public Function CheckTemAnoEconomicoActivo(ByVal IDEscola As Integer, ByVal IDAnoEconomico As Integer) As Boolean
            Dim dsSC As DataSet = DB.Select(DALSASE.AnoEconomico.Columns.Pk_AnoEconomico).From(DALSASE.AnoEconomico.Schema).Where(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALSASE.AnoEconomico.Columns.Activo).IsNotEqualTo(0).And(DALSASE.AnoEconomico.Columns.Pk_AnoEconomico).IsNotEqualTo(IDAnoEconomico).ExecuteDataSet
            If dsSC.Tables(0).Rows.Count > 0 Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Builds the sector list offered for a year by appending raw SQL to the SubSonic SELECT.
        ''' {0} is later replaced with an IN list of the year's sector types.
        ''' </summary>
        Public Function Get_Sectores(ByVal AnoEconomico As Integer) As List(Of DALDTOsSASE.DTOSector)
            Dim lsSectores As New List(Of DALDTOsSASE.DTOSector)
            Dim sqlQuery As String = DB.Select().From(DALSASE.Sector.Schema).BuildSqlStatement()
            sqlQuery += "WHERE " + DALSASE.Sector.Columns.TipoSector + " IN {0} "
            ' From 2018, sectors with key above 30 are also accepted when their SubSector is one
            ' of three listed codes. Before 2018, only keys up to 30 qualify.
            If AnoEconomico >= 2018 Then
                sqlQuery += "AND (" + DALSASE.Sector.Columns.Pk_Sector + "<=30 "
                sqlQuery += "OR " + DALSASE.Sector.Columns.SubSector + " IN ('10#09', '10#10', '10#11') )"
            Else
                sqlQuery += "AND " + DALSASE.Sector.Columns.Pk_Sector + "<=30 "
            End If
            ' FormatWith fills {0} with the IN list built by UtilService.BuildIN. Example: for
            ' 2019 the list includes "AEDT", while for 2018 it does not.
            sqlQuery = sqlQuery.FormatWith(TalroZo.GLOBAL_.UtilService.BuildIN(GetListaSectoresSaldoInicial(AnoEconomico)))
            ' Runs the finished SQL text on the local database through MilaLia's SQL.Q with no
            ' parameters. Missing cells fall back to 0 or an empty string in the reads below.
            Dim dt = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Local, sqlQuery, SQL.EmptyParam)
            For Each dr As DataRow In dt.Rows
                Dim FKSector As Integer = Rows.Try(dr, DALSASE.Sector.Columns.Pk_Sector, 0)
                Dim abreviatura As String = Rows.Try(dr, DALSASE.Sector.Columns.AbreviaturaSector, "")
                Dim descricao As String = Rows.Try(dr, DALSASE.Sector.Columns.DescricaoSector, "")
                Dim tipo As String = Rows.Try(dr, DALSASE.Sector.Columns.TipoSector, "")
                Dim DTOsetor As New DALDTOsSASE.DTOSector(FKSector, abreviatura, descricao, tipo)
                lsSectores.Add(DTOsetor)
            Next
            Return lsSectores
        End Function
        ''' <summary>
        ''' Returns the year's debit and credit opening balances plus the initial balances summed
        ''' per sector description, for the school and year number (not key) given.
        ''' </summary>
        Public Function Get_SaldoInicial(ByVal anoEconomico As Integer, ByVal pkEscola As Integer) As DALDTOsSASE.DTOFolhaCofreSaldoInicial
            Dim selectcolumns() As String = {DALSASE.AnoEconomico.Columns.SaldoInicialCredito & " SaldoInicialCredito", DALSASE.AnoEconomico.Columns.SaldoInicialDebito & " SaldoInicialDebito", DALSASE.AnoEconomicoSaldoInicial.Columns.Valor + " Valor", DALSASE.Sector.Columns.DescricaoSector + " DescricaoSector"}
            ' This query goes through GalmelioDal.DALSASE.DB rather than the DB used elsewhere.
            ' The inner join repeats the year's columns on every balance row. The left join keeps
            ' balances whose sector is missing, with a null description.
            Dim dt As DataTable = GalmelioDal.DALSASE.DB.Select(selectcolumns).From(DALSASE.AnoEconomico.Schema) _
                .InnerJoin(DALSASE.AnoEconomicoSaldoInicial.Fk_AnoEconomicoColumn, DALSASE.AnoEconomico.Pk_AnoEconomicoColumn) _
                .LeftOuterJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.AnoEconomicoSaldoInicial.Fk_SectorColumn) _
                .Where(DALSASE.AnoEconomico.Columns.AnoEconomicoX).IsEqualTo(anoEconomico) _
                .And(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                .OrderAsc(DALSASE.Sector.Columns.DescricaoSector) _
                .ExecuteDataSet().Tables(0)
            Dim u As New TalroZo.GLOBAL_.UtilService
            Dim SaldoInicialDebito As Double = 0
            Dim SaldoInicialCredito As Double = 0
            ' The debit and credit values are the same on every joined row, so reading row 0 is
            ' enough. A year with no balance rows returns zeros because the inner join yields
            ' nothing.
            If dt.Rows.Count > 0 Then
                SaldoInicialCredito = u.TryGetValue(Of Double)(dt.Rows(0)("SaldoInicialCredito"), 0)
                SaldoInicialDebito = u.TryGetValue(Of Double)(dt.Rows(0)("SaldoInicialDebito"), 0)
            End If
            Dim FCSI As New DALDTOsSASE.DTOFolhaCofreSaldoInicial(SaldoInicialDebito, SaldoInicialCredito)
            Dim CreditoDetalhes = New Dictionary(Of String, Double)
            ' Values are summed per description. Sectors sharing a description, or without one
            ' (key ""), collapse into a single entry.
            For Each dr As DataRow In dt.Rows
                Dim DescricaoSector = u.TryGetValue(Of String)(dr("DescricaoSector"), "")
                Dim Valor = u.TryGetValue(Of Double)(dr("Valor"), 0)
                If CreditoDetalhes.ContainsKey(DescricaoSector) Then
                    CreditoDetalhes(DescricaoSector) += Valor
                Else
                    CreditoDetalhes(DescricaoSector) = Valor
                End If
            Next
            FCSI.CreditoDetalhes = CreditoDetalhes
            Return FCSI
        End Function

        ''' <summary>
        ''' Same as Get_SaldoInicial but without the Sector join. CreditoDetalhes is keyed by the
        ''' sector key converted to text, for example "10", instead of by description.
        ''' </summary>
        Public Function Get_SaldoInicialImpressaoFolhaCofre(ByVal anoEconomico As Integer, ByVal pkEscola As Integer) As DALDTOsSASE.DTOFolhaCofreSaldoInicial
            Dim selectcolumns() As String = {DALSASE.AnoEconomico.Columns.SaldoInicialCredito & " SaldoInicialCredito", DALSASE.AnoEconomico.Columns.SaldoInicialDebito & " SaldoInicialDebito", DALSASE.AnoEconomicoSaldoInicial.Columns.Valor + " Valor", DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_Sector + " Fk_Sector"}
            Dim dt As DataTable = DB.Select(selectcolumns).From(DALSASE.AnoEconomico.Schema).InnerJoin(DALSASE.AnoEconomicoSaldoInicial.Fk_AnoEconomicoColumn, DALSASE.AnoEconomico.Pk_AnoEconomicoColumn) _
                .Where(DALSASE.AnoEconomico.Columns.AnoEconomicoX).IsEqualTo(anoEconomico) _
                .And(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                .ExecuteDataSet.Tables(0)
            Dim u As New TalroZo.GLOBAL_.UtilService
            Dim SaldoInicialDebito As Double = 0
            Dim SaldoInicialCredito As Double = 0
            If dt.Rows.Count > 0 Then
                SaldoInicialCredito = u.TryGetValue(Of Double)(dt.Rows(0)("SaldoInicialCredito"), 0)
                SaldoInicialDebito = u.TryGetValue(Of Double)(dt.Rows(0)("SaldoInicialDebito"), 0)
            End If
            Dim FCSI As New DALDTOsSASE.DTOFolhaCofreSaldoInicial(SaldoInicialDebito, SaldoInicialCredito)
            Dim CreditoDetalhes = New Dictionary(Of String, Double)
            For Each dr As DataRow In dt.Rows
                ' Despite the variable name, this holds the Fk_Sector value as a string. A null
                ' sector becomes "".
                Dim DescricaoSector = u.TryGetValue(Of String)(dr("Fk_Sector"), "")
                Dim Valor = u.TryGetValue(Of Double)(dr("Valor"), 0)
                If CreditoDetalhes.ContainsKey(DescricaoSector) Then
                    CreditoDetalhes(DescricaoSector) += Valor
                Else
                    CreditoDetalhes(DescricaoSector) = Valor
                End If
            Next
            FCSI.CreditoDetalhes = CreditoDetalhes
            Return FCSI
        End Function
        ''' <summary>
        ''' Finds the year by its number alone, with no school filter. For a year number that
        ''' several schools share, the key comes from whichever row the active-record constructor
        ''' loads.
        ''' </summary>
        Public Function GetPKAnoEconomico(ByVal anodesc As Integer) As Integer
            Dim AE As New DALSASE.AnoEconomico(DALSASE.AnoEconomico.Columns.AnoEconomicoX, anodesc)
            Return AE.Pk_AnoEconomico
        End Function
        ''' <summary>
        ''' Rolls the school into NovoAno from AnoAnterior. The calls below are ordered: the year
        ''' row must exist before months, balances and quarters can reference PKAnoNovo, and the
        ''' balance rows must exist before UpdateSaldosIniciais_NovoAno fills them.
        ''' </summary>
        Public Sub CreateNovoAnoEconomico(ByVal IDEscola As Integer, ByVal AnoAnterior As Integer, ByVal NovoAno As Integer, ByVal UtilizadorLog As String, ByVal TemContabilidade As Boolean)
            Dim ASI As New AuxiliosGalmelioService()
            Dim PKAnoNovo As Integer = 0
            ' With accounting, the D_RegCopiaEncargoRelNec table is created on demand with the
            ' five columns below. GravaRegistoCopiaContabilidade later records copied records with
            ' these fields.
            If TemContabilidade Then
                Dim CSC As New ComunicacaoContabilidadeService
                If CSC.VerificaExisteTabelaNaContabilidade("D_RegCopiaEncargoRelNec") = False Then  'Se ainda não existir cria-se a tabela
                    Dim colunas As New Dictionary(Of String, String)
                    colunas.Add("TipoRegisto", "VARCHAR(100)")
                    colunas.Add("AnoAnterior", "INT")
                    colunas.Add("IdRegistoAnterior", "INT")
                    colunas.Add("NovoAno", "INT")
                    colunas.Add("IdRegistoNovo", "INT")
                    CSC.CriaTabelaNaContabilidade("D_RegCopiaEncargoRelNec", colunas, "")
                End If
            End If
            ' Sectors missing for the new year are created first, so the availability and balance
            ' steps that follow can see them.
            With New SetoresService
                .CriaNovosSetoresEmFalta(AnoAnterior, NovoAno, False, UtilizadorLog)
            End With

            CreateNovoAno_TabelaDisponibilidadeSetor(AnoAnterior, NovoAno)
            ' Returns the existing key when the school already has NovoAno, so running this again
            ' reuses the year instead of duplicating it. The child creators below also return
            ' early when rows already exist.
            PKAnoNovo = CreateNovoAno_TabelaAnoEconomico(IDEscola, NovoAno)
            CreateNovoAno_TabelaAnoEconomicoMes(PKAnoNovo, NovoAno)
            CreateNovoAno_TabelaAnoEconomicoSaldoInicial(PKAnoNovo, AnoAnterior, NovoAno)
            CreateNovoAno_TabelaAnoEconomicoTrimestre(PKAnoNovo, NovoAno)
            ' The log label "Novo Ano <year>" is used as the audit text on the saved balance rows.
            UpdateSaldosIniciais_NovoAno(PKAnoNovo, IDEscola, AnoAnterior, NovoAno, "Novo Ano " & NovoAno & "", TemContabilidade)

            ' Without accounting, Encargo and RelacaoNecessidade rows are always copied. With
            ' accounting, they are copied only for new years up to 2016, and the final True makes
            ' those copies also go to the accounting side.
            If Not TemContabilidade Then
                CreateNovoAno_TabelaEncargos(IDEscola, AnoAnterior, NovoAno, True, UtilizadorLog, False)
                CreateNovoAno_TabelaRelacaoNecessidades(IDEscola, AnoAnterior, NovoAno, UtilizadorLog, False)
            Else
                If NovoAno <= 2016 Then     'Se a contabilidade estiver menor ou igual a 2016 cria as necessidades e os encargos sem incluir no POC
                    CreateNovoAno_TabelaEncargos(IDEscola, AnoAnterior, NovoAno, True, UtilizadorLog, True)
                    CreateNovoAno_TabelaRelacaoNecessidades(IDEscola, AnoAnterior, NovoAno, UtilizadorLog, True)
                End If
            End If

            ' The log entry is written after all steps, so a failure earlier in the sequence
            ' leaves no log line.
            ASI.SaveLog("CRIAÇÃO DE NOVO ANO", 0, "", "Criou novo ano de " & NovoAno & "", AnoAnterior, "", UtilizadorLog)
        End Sub
        ''' <summary>
        ''' Fills the new year's sector balances and the year's opening debit, credit, deposit, cash
        ''' and total. A single dictionary from sector key to amount is built first, then written
        ''' row by row.
        ''' </summary>
        Public Sub UpdateSaldosIniciais_NovoAno(ByVal PKAnoNovo As Integer, ByVal IDEscola As Integer, ByVal AnoAnterior As Integer, ByVal AnoNovo As Integer, ByVal TipoRegisto As String, ByVal UsaContabilidade As Boolean)
            Dim UT As New TalroZo.GLOBAL_.UtilService
            Dim SS As New ImpressoesService
            Dim DicSFsValores As New Dictionary(Of Integer, Double)
            Dim SomaSaldosSectores As Double = 0
            ' The three sectors are looked up by SubSector code. When a code has no sector, the
            ' object is new; the first branch then skips it.
            Dim SetorAEDT As New DALSASE.Sector(DALSASE.Sector.Columns.SubSector, "10#09")
            Dim SetorAETP As New DALSASE.Sector(DALSASE.Sector.Columns.SubSector, "10#10")
            Dim SetorAEAPQ As New DALSASE.Sector(DALSASE.Sector.Columns.SubSector, "10#11")

            If AnoNovo >= 2018 AndAlso UsaContabilidade Then      'Se a contabilidade é mandatória, os saldos iniciais vêm da contabilidade

                ' The map is keyed by sector key. Every known key is added with a rounded value,
                ' or 0 when the accounting side has no balance for it.
                Dim DCSaldosSectores = New ContabilidadeDAL.DAL.SaseService().GetSaldoAnoEconomicoParaSASE(IDEscola, AnoNovo)

                ' Dictionary.Add throws if a key is added twice, so every key added in this branch
                ' must be distinct, including the three SubSector sector keys.
                DicSFsValores.Add(1, If(DCSaldosSectores.ContainsKey(1), UT.Arredonda(DCSaldosSectores(1), 2), 0))
                DicSFsValores.Add(4, If(DCSaldosSectores.ContainsKey(4), UT.Arredonda(DCSaldosSectores(4), 2), 0))
                DicSFsValores.Add(5, If(DCSaldosSectores.ContainsKey(5), UT.Arredonda(DCSaldosSectores(5), 2), 0))
                DicSFsValores.Add(3, If(DCSaldosSectores.ContainsKey(3), UT.Arredonda(DCSaldosSectores(3), 2), 0))
                DicSFsValores.Add(2, If(DCSaldosSectores.ContainsKey(2), UT.Arredonda(DCSaldosSectores(2), 2), 0))

                If Not SetorAEAPQ.IsNew Then
                    DicSFsValores.Add(SetorAEAPQ.Pk_Sector, If(DCSaldosSectores.ContainsKey(SetorAEAPQ.Pk_Sector), UT.Arredonda(DCSaldosSectores(SetorAEAPQ.Pk_Sector), 2), 0))
                End If
                If Not SetorAETP.IsNew Then
                    DicSFsValores.Add(SetorAETP.Pk_Sector, If(DCSaldosSectores.ContainsKey(SetorAETP.Pk_Sector), UT.Arredonda(DCSaldosSectores(SetorAETP.Pk_Sector), 2), 0))
                End If
                If Not SetorAEDT.IsNew Then
                    DicSFsValores.Add(SetorAEDT.Pk_Sector, If(DCSaldosSectores.ContainsKey(SetorAEDT.Pk_Sector), UT.Arredonda(DCSaldosSectores(SetorAEDT.Pk_Sector), 2), 0))
                End If
                DicSFsValores.Add(20, If(DCSaldosSectores.ContainsKey(20), UT.Arredonda(DCSaldosSectores(20), 2), 0))
                DicSFsValores.Add(10, If(DCSaldosSectores.ContainsKey(10), UT.Arredonda(DCSaldosSectores(10), 2), 0))

                DicSFsValores.Add(28, If(DCSaldosSectores.ContainsKey(28), UT.Arredonda(DCSaldosSectores(28), 2), 0))

                DicSFsValores.Add(14, If(DCSaldosSectores.ContainsKey(14), UT.Arredonda(DCSaldosSectores(14), 2), 0))
                DicSFsValores.Add(27, If(DCSaldosSectores.ContainsKey(27), UT.Arredonda(DCSaldosSectores(27), 2), 0))
                DicSFsValores.Add(24, If(DCSaldosSectores.ContainsKey(24), UT.Arredonda(DCSaldosSectores(24), 2), 0))
                DicSFsValores.Add(25, If(DCSaldosSectores.ContainsKey(25), UT.Arredonda(DCSaldosSectores(25), 2), 0))

            Else
                ' Without accounting, balances come from the previous year's December financial
                ' analysis. The enumeration dictionary only supplies the Rubrica label used in the
                ' filter below.
                Dim dicSet = MilaLia.Core.Extensions.Enums.AsDictionary(Of Tipos.DiscriminacaoSaldos)()

                Dim dtdiscrim As DataTable = SS.PreencheTabelaSF03(AnoAnterior, IDEscola)
                Dim valorOutrosCont As Double = 0
                ' The SF03 row whose Rubrica equals the label for entry 11 gives valorOutrosCont.
                ' When there is no such row, it stays 0.
                Dim dr() As DataRow = dtdiscrim.Select("Rubrica = '" & dicSet(11) & "'")
                If Not dr Is Nothing AndAlso dr.Count > 0 Then valorOutrosCont = Rows.Try(dr(0), "Saldo", CDbl(0))

                Dim ASer As New AnaliseFinanceiraService
                Dim dtoanalise As DTOAnaliseFinanceira
                dtoanalise = ASer.GetAnaliseFinaceiraByMesAnoEconomico(12, AnoAnterior, IDEscola)
                ' Analysis group numbers map onto fixed sector keys; group 0 is ignored. Groups 10
                ' and 11 split one amount: sector 24 gets the final balance minus valorOutrosCont
                ' and sector 25 gets valorOutrosCont. Example: 500 with 120 gives 380 and 120.
                For Each ditem As Integer In dtoanalise.AnaliseFinanceiraGlobal.Keys
                    Select Case ditem
                        Case 0
                            'N/A
                        Case 1
                            DicSFsValores.Add(1, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 2
                            DicSFsValores.Add(4, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 3
                            DicSFsValores.Add(3, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 4
                            DicSFsValores.Add(2, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 5
                            DicSFsValores.Add(20, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 6
                            DicSFsValores.Add(10, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 7
                            DicSFsValores.Add(28, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 8
                            DicSFsValores.Add(14, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 9
                            DicSFsValores.Add(27, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 10
                            DicSFsValores.Add(24, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal - valorOutrosCont)
                        Case 11
                            DicSFsValores.Add(25, valorOutrosCont)
                        Case 12
                            ' Groups 12–14 use the keys of the SubSector sectors without checking
                            ' IsNew, so these cases depend on those sectors existing.
                            DicSFsValores.Add(SetorAEDT.Pk_Sector, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 13
                            DicSFsValores.Add(SetorAETP.Pk_Sector, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                        Case 14
                            DicSFsValores.Add(SetorAEAPQ.Pk_Sector, dtoanalise.AnaliseFinanceiraGlobal(ditem).SaldoFinal)
                    End Select
                Next

            End If

            'Insere os Sectores Principais
            For Each itemSetorSaldo_Key As Integer In DicSFsValores.Keys

                ' For each sector in the map, the new year's balance row for that sector is looked
                ' up, if any.
                Dim selectcolumns() As String = {DALSASE.AnoEconomicoSaldoInicial.Columns.Pk_AnoEconomicoSaldoInicial}
                Dim dsSC As DataSet = DB.Select(selectcolumns).From(DALSASE.AnoEconomicoSaldoInicial.Schema) _
                .Where(DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_AnoEconomico).IsEqualTo(PKAnoNovo) _
                .And(DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_Sector).IsEqualTo(itemSetorSaldo_Key) _
                .ExecuteDataSet

                'Se for a primeira vez que foi criada a tabela DALSASE.AnoEconomicoSaldoInicial, cria os registos do ano anterior copiado.
                If dsSC.Tables(0).Rows.Count = 0 Then
                    ' The stored value is rounded to two decimals, but SomaSaldosSectores adds the
                    ' unrounded amount. The total can therefore differ slightly from the sum of
                    ' the stored values.
                    Dim NovoSaldoInicialSector = New DALSASE.AnoEconomicoSaldoInicial
                    NovoSaldoInicialSector.Valor = Math.Round(DicSFsValores(itemSetorSaldo_Key), 2)
                    SomaSaldosSectores += DicSFsValores(itemSetorSaldo_Key)
                    NovoSaldoInicialSector.Fk_AnoEconomico = PKAnoNovo
                    NovoSaldoInicialSector.Fk_Sector = itemSetorSaldo_Key
                    NovoSaldoInicialSector.Save(TipoRegisto)
                Else
                    ' An existing row is updated in place. A zero key or a key that loads nothing
                    ' skips the sector, and its amount is then left out of SomaSaldosSectores.
                    Dim s = UT.TryGetValue(Of Integer)(dsSC.Tables(0).Rows(0)(0), 0)     'PK_AnoEconomicoSaldoInicial
                    If s <> 0 Then
                        Dim act As New DALSASE.AnoEconomicoSaldoInicial(s)
                        If act.IsNew Then Continue For
                        act.Valor = Math.Round(DicSFsValores(itemSetorSaldo_Key), 2)
                        SomaSaldosSectores += DicSFsValores(itemSetorSaldo_Key)
                        act.Save(TipoRegisto)
                    End If
                End If

            Next
            'TRATAR O SALDO INICIAL
            'Requisito 73 : O saldo inicial do cofre deve ser calculado da seguinte forma:
            'Saldo Inicial Débito = Folho de Cofre Ano Anterior = ( Total de Débitos Ano Anterior (Receitas/Despesas + Movimentos Bancários) 
            '- Total de Créditos Ano Anterior (Receitas/Despesas + Movimentos Bancários))
            'Saldo Inicial Crédito = Movimentos Bancários (Depósitos- Levantamentos)
            '     Saldo inicial  Numerário = Saldo Inicial Debito - Saldo Inicial Crédito
            Dim FCS As New FolhaCofreService
            Dim SumDebitos, SumCreditos, SumDebitosCofre, SumCreditosCofre As Double
            SumDebitos = 0
            SumCreditos = 0
            SumDebitosCofre = 0
            SumCreditosCofre = 0

            ' Sums every cash-sheet movement up to 31 December of the previous year for the
            ' school. The two trailing zeros are passed unchanged to Get_Movimentos.
            For Each DTOFCM As DALDTOsSASE.DTOFolhaCofreMovimento In FCS.Get_Movimentos(UT.CDateMinha("31-12-" & AnoAnterior).Date, IDEscola, 0, 0)
                SumDebitos += DTOFCM.ReceitasDespesasDebito
                SumCreditos += DTOFCM.ReceitasDespesasCredito
                SumDebitosCofre += DTOFCM.MovimentoBancarioDebito
                SumCreditosCofre += DTOFCM.MovimentoBancarioCredito
            Next
            ' Worked example: debits 1000 and credits 400 give a debit opening of 600. Bank
            ' credits 250 and bank debits 100 give a credit opening of 150. Cash is 600 − 150 =
            ' 450.
            Dim SaldoInicialDebito As Double = Math.Round(SumDebitos - SumCreditos, 2) 'FolhaCofre_Anterior
            Dim SaldoInicialCredito As Double = Math.Round(SumCreditosCofre - SumDebitosCofre, 2)
            Dim SumSaldoInicial As Double = Math.Round(SaldoInicialDebito - SaldoInicialCredito, 2)
            ' The year is reloaded by key. If PKAnoNovo finds no row, nothing is written.
            Dim NovoAnoEco As New DALSASE.AnoEconomico(PKAnoNovo)
            If Not NovoAnoEco.IsNew Then

                ' With the example figures and a sector total of 800, deposit is 800 − 450 = 350,
                ' cash 450, total and credit 800, and debit 600.
                If AnoNovo >= 2018 AndAlso UsaContabilidade Then      'Se a contabilidade é mandatória, os saldos iniciais vêm da contabilidade
                    NovoAnoEco.SaldoInicialDeposito = UT.Arredonda(SomaSaldosSectores - SumSaldoInicial, 2)
                    NovoAnoEco.SaldoInicialNumerario = SumSaldoInicial
                    NovoAnoEco.SaldoInicialTotal = UT.Arredonda(SomaSaldosSectores, 2)
                    NovoAnoEco.SaldoInicialDebito = SaldoInicialDebito
                    NovoAnoEco.SaldoInicialCredito = UT.Arredonda(SomaSaldosSectores, 2)
                Else
                    ' With the same figures, deposit and credit are 150, cash 450, and total and
                    ' debit 600.
                    NovoAnoEco.SaldoInicialDeposito = SaldoInicialCredito
                    NovoAnoEco.SaldoInicialNumerario = SumSaldoInicial
                    NovoAnoEco.SaldoInicialTotal = SaldoInicialDebito
                    NovoAnoEco.SaldoInicialDebito = SaldoInicialDebito
                    NovoAnoEco.SaldoInicialCredito = SaldoInicialCredito
                End If
                NovoAnoEco.Save(TipoRegisto)


            End If
        End Sub
        ''' <summary>
        ''' Deletes the year's balance rows whose sector is not in the fixed list and returns a
        ''' fixed message. The year is found with GetPKAnoEconomico, so it matches on the year
        ''' number only.
        ''' </summary>
        Public Function CorrigirExcessoSectoresSaldoInicialAnoEconomico(ByVal anoeconomico As Integer) As String
            Dim pkanoeco As Integer = GetPKAnoEconomico(anoeconomico)
            Dim listSaldosIniciais As DALSASE.AnoEconomicoSaldoInicialCollection = DB.Select().From(DALSASE.AnoEconomicoSaldoInicial.Schema).Where(DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_AnoEconomico).IsEqualTo(pkanoeco).ExecuteAsCollection(Of DALSASE.AnoEconomicoSaldoInicialCollection)()

            ' These are the sector keys kept. Sectors 5 and 6, which other methods merge into keys
            ' 2 and 1, are not in the list and get deleted.
            Dim LsTempSectores As List(Of Integer) = {1, 2, 3, 4, 10, 14, 20, 24, 25, 27, 28}.ToList
            For Each si As DALSASE.AnoEconomicoSaldoInicial In listSaldosIniciais
                If Not LsTempSectores.Contains(si.Fk_Sector) Then SubSonic.ActiveRecord(Of DALSASE.AnoEconomicoSaldoInicial).Delete(si.Pk_AnoEconomicoSaldoInicial)
            Next
            Return "Auxílio Concluído"
        End Function
        ''' <summary>
        ''' Copies the sector availability of AnoAnterior to NovoAno with every entry marked
        ''' unavailable, then lets SetoresService recompute availability for the new year.
        ''' </summary>
        Public Sub CreateNovoAno_TabelaDisponibilidadeSetor(ByVal AnoAnterior As Integer, ByVal NovoAno As Integer)
            Dim DSAE As New DALSASE.DisponibilidadeSectorAnoEconomico(DALSASE.DisponibilidadeSectorAnoEconomico.Columns.AnoEconomico, NovoAno)
            ' If any availability row already exists for NovoAno, nothing is done. These rows
            ' carry no school, so the check is global.
            If Not DSAE.IsNew Then Exit Sub
            Dim UT As New TalroZo.GLOBAL_.UtilService
            Dim DS As DataSet = DB.Select.From(DALSASE.DisponibilidadeSectorAnoEconomico.Schema).Where(DALSASE.DisponibilidadeSectorAnoEconomico.Columns.AnoEconomico).IsEqualTo(AnoAnterior).ExecuteDataSet
            For Each DR As DataRow In DS.Tables(0).Rows
                ' Key 0 creates a new row. The sector comes from the previous year's row; a null
                ' sector becomes 0.
                Dim DSAENovoAno As New DALSASE.DisponibilidadeSectorAnoEconomico(0)
                DSAENovoAno.Fk_Sector = UT.TryGetValue(Of Integer)(DR.Item("FK_Sector"), 0)
                DSAENovoAno.AnoEconomico = NovoAno
                DSAENovoAno.Disponivel = False
                DSAENovoAno.Save("Novo Ano " & NovoAno & "")
            Next
            With New SetoresService
                .AtualizaDisponibilidadeSetores(NovoAno, "Novo Ano " & NovoAno & "")
            End With
        End Sub
        ''' <summary>
        ''' Returns the school's key for NovoAno, inserting an inactive year with all balances at 0
        ''' when none exists. The inserted row's key is read after Save.
        ''' </summary>
        Public Function CreateNovoAno_TabelaAnoEconomico(ByVal IDEscola As Integer, ByVal NovoAno As Integer) As Integer
            ' The lookup matches on the year and the school.
            Dim PKAnoExistente As Integer = DB.Select(DALSASE.AnoEconomico.Columns.Pk_AnoEconomico) _
                .From(DALSASE.AnoEconomico.Schema) _
                .Where(DALSASE.AnoEconomico.Columns.AnoEconomicoX).IsEqualTo(NovoAno) _
                .And(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .ExecuteScalar(Of Integer)()
            If PKAnoExistente <> 0 Then
                'Já existe esse Ano Economico
                Return PKAnoExistente
            Else
                ' The year is created inactive. Activation is left to SaveAnoEconomico, which also
                ' clears the flag on the school's other years.
                Dim NovoAE As New DALSASE.AnoEconomico(0)
                NovoAE.Fk_Escola = IDEscola
                NovoAE.AnoEconomicoX = NovoAno
                NovoAE.Activo = False
                NovoAE.SaldoInicialDeposito = 0
                NovoAE.SaldoInicialNumerario = 0
                NovoAE.SaldoInicialTotal = 0
                NovoAE.SaldoInicialDebito = 0
                NovoAE.SaldoInicialCredito = 0
                NovoAE.Save("Novo Ano " & NovoAno & "")
                Return NovoAE.Pk_AnoEconomico
            End If
            ' When a row for NovoAno already exists for the school, its key is returned above.
            Return 0
        End Function
        ''' <summary>
        ''' Creates the twelve unlocked months once. The check only asks whether any month row
        ''' exists for the year, not whether all twelve do.
        ''' </summary>
        Public Sub CreateNovoAno_TabelaAnoEconomicoMes(ByVal PKNovoAno As Integer, ByVal NovoAno As Integer)
            Dim AE As New DALSASE.AnoEconomicoMe(DALSASE.AnoEconomicoMe.Columns.Fk_AnoEconomico, PKNovoAno)
            If Not AE.IsNew Then Exit Sub
            For numMes As Integer = 1 To 12
                Dim NovoMes As New DALSASE.AnoEconomicoMe(0)
                NovoMes.Fk_AnoEconomico = PKNovoAno
                NovoMes.Mes = numMes
                NovoMes.Bloqueado = False
                NovoMes.Save("Novo Ano " & NovoAno & "")
            Next
        End Sub
        ''' <summary>
        ''' Copies the set of sectors from the previous year of the same school into the new year,
        ''' with every value 0. The values are filled later by UpdateSaldosIniciais_NovoAno.
        ''' </summary>
        Public Sub CreateNovoAno_TabelaAnoEconomicoSaldoInicial(ByVal PKNovoAno As Integer, ByVal AnoAnterior As Integer, ByVal NovoAno As Integer)
            Dim ANSI As New DALSASE.AnoEconomicoSaldoInicial(DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_AnoEconomico, PKNovoAno)
            ' Returns early when the new year already has any balance row, so running the rollover
            ' again keeps existing values.
            If Not ANSI.IsNew Then Exit Sub
            Dim PKAEAnterior As Integer = 0
            ' The school is read from the new year row so that the previous year is looked up for
            ' the same school. If none is found, PKAEAnterior is 0 and, normally, no rows are
            ' copied.
            Dim IDEscolaNovoAno = (New DALSASE.AnoEconomico(PKNovoAno)).Fk_Escola
            PKAEAnterior = DB.Select(DALSASE.AnoEconomico.Columns.Pk_AnoEconomico) _
                .From(DALSASE.AnoEconomico.Schema) _
                .Where(DALSASE.AnoEconomico.Columns.AnoEconomicoX).IsEqualTo(AnoAnterior) _
                .And(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(IDEscolaNovoAno) _
                .ExecuteScalar(Of Integer)()
            Dim UT As New TalroZo.GLOBAL_.UtilService
            Dim ds As DataSet = DB.Select.From(DALSASE.AnoEconomicoSaldoInicial.Schema).Where(DALSASE.AnoEconomicoSaldoInicial.Columns.Fk_AnoEconomico).IsEqualTo(PKAEAnterior).ExecuteDataSet
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim NovoAnoEco As New DALSASE.AnoEconomicoSaldoInicial(0)
                NovoAnoEco.Fk_AnoEconomico = PKNovoAno
                NovoAnoEco.Fk_Sector = UT.TryGetValue(Of Integer)(dr.Item("FK_Sector"), 0)
                NovoAnoEco.Valor = 0.0
                NovoAnoEco.Save("Novo Ano " & NovoAno & "")
            Next
        End Sub
        ''' <summary>
        ''' Creates four quarter links once, using keys 1–4 directly as Trimestre keys. Only quarter
        ''' 1 starts active.
        ''' </summary>
        Public Sub CreateNovoAno_TabelaAnoEconomicoTrimestre(ByVal PKNovoAno As Integer, ByVal NovoAno As Integer)
            Dim ANTR As New DALSASE.AnoEconomicoTrimestre(DALSASE.AnoEconomicoTrimestre.Columns.Fk_AnoEconomico, PKNovoAno)
            If Not ANTR.IsNew Then Exit Sub
            For numTri As Integer = 1 To 4
                Dim NovoTri As New DALSASE.AnoEconomicoTrimestre(0)
                NovoTri.Fk_AnoEconomico = PKNovoAno
                NovoTri.Fk_Trimestre = numTri
                NovoTri.Activo = If(numTri = 1, True, False)
                NovoTri.Bloqueado = False
                NovoTri.Save("Novo Ano " & NovoAno & "")
            Next
        End Sub
        ''' <summary>
        ''' Copies the school's unpaid Encargo rows with a non-zero total from AnoAnterior to
        ''' AnoNovo, together with their products, product entries, warehouse entries and links to
        ''' needs-list products.
        ''' </summary>
        Public Sub CreateNovoAno_TabelaEncargos(ByVal IDEscola As Integer, ByVal AnoAnterior As Integer, ByVal AnoNovo As Integer, ByVal VerificarSeExistemDados As Boolean, ByVal UtilizadorLOG As String, ByVal TemContabilidade As Boolean)
            Dim EN As New DALSASE.Encargo(DALSASE.Encargo.Columns.AnoEconomico, AnoNovo)
            ' With VerificarSeExistemDados set, any existing Encargo for AnoNovo, from any school,
            ' stops the copy. With the flag off, the copy always runs.
            If Not EN.IsNew Then
                If VerificarSeExistemDados = True Then
                    Exit Sub
                End If
            End If
            Dim UT As New TalroZo.GLOBAL_.UtilService
            ' The order by commitment, RDF and requisition number decides the order in which the
            ' new numbers are handed out below.
            Dim ds As DataSet = DB.Select.From(DALSASE.Encargo.Schema).Where(DALSASE.Encargo.Columns.AnoEconomico).IsEqualTo(AnoAnterior).And(DALSASE.Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALSASE.Encargo.Columns.DataPagamento).IsNull.And(DALSASE.Encargo.Columns.ValorTotalComIva).IsNotEqualTo(0).OrderAsc(DALSASE.Encargo.Columns.NumeroDeCompromisso).OrderAsc(DALSASE.Encargo.Columns.NumeroRDF).OrderAsc(DALSASE.Encargo.Columns.NumeroRequisicao).ExecuteDataSet
            Dim NumeroCompromisso As Integer = 0
            Dim NumeroRDF As Integer = 0
            Dim NumeroRequisicao As Integer = 0
            Dim CSC As New ComunicacaoContabilidadeService
            Dim PKNovoAno As Integer = 0
            ' With accounting, the counters continue from the last numbers already used in the new
            ' year. Without it, they start at 0, so the first copy gets number 1.
            If TemContabilidade Then
                PKNovoAno = CSC.GetUltimoNumLancamentoPOCContabilidade(AnoNovo, IDEscola)
                NumeroCompromisso = CSC.GetUltimoNumero_Compromisso(AnoNovo, False)
                NumeroRDF = CSC.GetUltimoNumeroRDF(AnoNovo)
                NumeroRequisicao = CSC.GetUltimoNumRequisicao(AnoNovo)
            End If

            ' Each non-zero number is replaced by the next counter value, and 0 stays 0. Example:
            ' a counter at 12 with commitments 5, 0, 9 gives 13, 0, 14.
            For Each DR As DataRow In ds.Tables(0).Rows
                Dim Compromisso As Integer = UT.TryGetValue(Of Integer)(DR.Item("NumeroDeCompromisso"), 0)
                If Not Compromisso = 0 Then
                    NumeroCompromisso += 1
                    Compromisso = NumeroCompromisso
                End If
                Dim NumRDF As Integer = UT.TryGetValue(Of Integer)(DR.Item("NumeroRDF"), 0)
                If Not NumRDF = 0 Then
                    NumeroRDF += 1
                    NumRDF = NumeroRDF
                End If
                Dim NumRequi As Integer = UT.TryGetValue(Of Integer)(DR.Item("NumeroRequisicao"), 0)
                If Not NumRequi = 0 Then
                    NumeroRequisicao += 1
                    NumRequi = NumeroRequisicao
                End If

                Dim NovoEncargo As New DALSASE.Encargo(0)
                NovoEncargo.Fk_Escola = IDEscola
                NovoEncargo.Fk_Setor = UT.TryGetValue(Of Integer)(DR.Item("FK_Setor"), 0)
                NovoEncargo.AnoEconomico = AnoNovo
                NovoEncargo.NumeroRequisicao = NumRequi
                NovoEncargo.CodigoRequisicao = UT.TryGetValue(Of String)((DR.Item("CodigoRequisicao")), "")
                NovoEncargo.NumeroRDF = NumRDF
                NovoEncargo.CodigoRDF = UT.TryGetValue(Of String)((DR.Item("CodigoRDF")), "")
                ' A date is set only when the original had one. The value is always 1 January of
                ' the new year, not the original date.
                If Not DR.Item("DataRequisicao") Is DBNull.Value Then
                    'FORCA ANO ECONOMICO PARA NÃO FICAR COM DÉCIMAS DEVIDO A FUSOS HORÁRIOS
                    NovoEncargo.DataRequisicao = UT.CDateMinha("01-01-" & AnoNovo).Date
                End If
                If Not DR.Item("DataRDF") Is DBNull.Value Then
                    'FORCA ANO ECONOMICO PARA NÃO FICAR COM DÉCIMAS DEVIDO A FUSOS HORÁRIOS
                    NovoEncargo.DataRDF = UT.CDateMinha("01-01-" & AnoNovo).Date
                End If
                NovoEncargo.Fk_Fornecedor = UT.TryGetValue(Of Integer)(DR.Item("FK_Fornecedor"), 0)
                NovoEncargo.Fk_FolhaCofreMovimento = UT.TryGetValue(Of Integer)(DR.Item("FK_FolhaCofreMovimento"), 0)
                NovoEncargo.NumeroFatura = UT.TryGetValue(Of String)((DR.Item("NumeroFatura")), "")
                ' The invoice date keeps its original day. The 1900 default is never used, because
                ' null was already excluded.
                If Not DR.Item("DataFatura") Is DBNull.Value Then NovoEncargo.DataFatura = DR.Try("DataFatura", New Date(1900, 1, 1)).Date
                ' The payment method is reset. Only rows without a payment date reach this loop,
                ' so the copy starts unpaid.
                NovoEncargo.Fk_FormaPagamento = 0
                NovoEncargo.ValorTotalSemIva = UT.TryGetValue(Of Double)(DR.Item("ValorTotalSemIva"), 0)
                NovoEncargo.ValorTotalIva = UT.TryGetValue(Of Double)(DR.Item("ValorTotalIva"), 0)
                NovoEncargo.ValorTotalComIva = UT.TryGetValue(Of Double)(DR.Item("ValorTotalComIva"), 0)
                NovoEncargo.NumeroDeCompromisso = Compromisso
                ' The commitment date is always 1 January of the new year, even when the copied
                ' commitment number is 0.
                NovoEncargo.DataDeCompromisso = UT.CDateMinha("01-01-" & AnoNovo).Date
                NovoEncargo.Fk_FolhaCofre = UT.TryGetValue(Of Integer)((DR.Item("FK_FolhaCofre")), 0)
                NovoEncargo.Fk_ClEconomica = DR.Try(DALSASE.Encargo.Columns.Fk_ClEconomica, 0)
                NovoEncargo.ClEconomica = DR.Try(DALSASE.Encargo.Columns.ClEconomica, "")
                NovoEncargo.Ff = DR.Try(DALSASE.Encargo.Columns.Ff, "")
                NovoEncargo.Atividade = DR.Try(DALSASE.Encargo.Columns.Atividade, "")
                NovoEncargo.Fk_Folio = DR.Try(DALSASE.Encargo.Columns.Fk_Folio, 0)
                ' The new Encargo is saved before its children, so NovoEncargo.Pk_Encargo holds
                ' the generated key they reference.
                NovoEncargo.Save("Novo Ano " & AnoNovo & "")
                Dim dsEncargosProduto As DataSet = DB.Select.From(DALSASE.EncargoProduto.Schema).Where(DALSASE.EncargoProduto.Columns.Fk_Encargo).IsEqualTo(CInt(DR.Item("PK_Encargo"))).ExecuteDataSet
                ' The old key is kept for the accounting calls below, which pair the previous-year
                ' record with the new one.
                Dim Pk_Encargo As Integer = DR.Try("PK_Encargo", 0)
                For Each drEncargosProduto As DataRow In dsEncargosProduto.Tables(0).Rows
                    Dim NovoEncargoProduto As New DALSASE.EncargoProduto(0)
                    ' Each child is re-pointed to the newly saved parent key. Each level is saved
                    ' before its own children are read, so the keys chain down: product, entry,
                    ' warehouse entry.
                    NovoEncargoProduto.Fk_Encargo = NovoEncargo.Pk_Encargo
                    NovoEncargoProduto.Fk_Produto = drEncargosProduto.Try("FK_Produto", 0)
                    NovoEncargoProduto.Fk_RelacaoNecessidadesProduto = UT.TryGetValue(Of Integer)(drEncargosProduto.Item("Fk_RelacaoNecessidadesProduto"), 0)
                    NovoEncargoProduto.QuantidadeRequisitada = UT.TryGetValue(Of Double)(drEncargosProduto.Item("QuantidadeRequisitada"), 0)
                    NovoEncargoProduto.PrecoSemIva = UT.TryGetValue(Of Double)(drEncargosProduto.Item("PrecoSemIva"), 0)
                    NovoEncargoProduto.Fk_Iva = UT.TryGetValue(Of Integer)(drEncargosProduto.Item("FK_Iva"), 0)
                    NovoEncargoProduto.NotaCredito = UT.TryGetValue(Of Boolean)(drEncargosProduto.Item("NotaCredito"), False)
                    NovoEncargoProduto.Save("Novo Ano " & AnoNovo & "")
                    'Product Entrada
                    Dim dsProdEntrada As DataSet = DB.Select.From(DALSASE.ProdutoEntrada.Schema).Where(DALSASE.ProdutoEntrada.Columns.Fk_EncargoProduto).IsEqualTo(CInt(drEncargosProduto.Item("PK_EncargoProduto"))).ExecuteDataSet
                    For Each rowProdEntrada As DataRow In dsProdEntrada.Tables(0).Rows
                        ' Product entries are found by the old EncargoProduto key but stored under
                        ' the new one.
                        Dim NovoProduEntrada As New DALSASE.ProdutoEntrada(0)
                        NovoProduEntrada.Fk_EncargoProduto = NovoEncargoProduto.Pk_EncargoProduto
                        NovoProduEntrada.QuantidadeEntrada = UT.TryGetValue(Of Double)(rowProdEntrada.Item("QuantidadeEntrada"), 0)
                        If Not rowProdEntrada.Item("DataEntrada") Is DBNull.Value Then
                            NovoProduEntrada.DataEntrada = rowProdEntrada.Try("DataEntrada", New Date(1900, 1, 1)).Date
                        End If
                        NovoProduEntrada.Fk_MovimentoProgramaExterno = UT.TryGetValue(Of Integer)(rowProdEntrada.Item("Fk_MovimentoProgramaExterno"), 0)
                        NovoProduEntrada.Save("Novo Ano " & AnoNovo & "")
                        'EntradaProdutoArmazem
                        Dim dsEntradaProdArmazem As DataSet = DB.Select.From(DALSASE.EntradaProdutoArmazem.Schema).Where(DALSASE.EntradaProdutoArmazem.Columns.Fk_ProdutoEntrada).IsEqualTo(CInt(rowProdEntrada.Item("PK_ProdutoEntrada"))).ExecuteDataSet
                        For Each rowEntradaProdArmazem As DataRow In dsEntradaProdArmazem.Tables(0).Rows
                            ' Warehouse entries follow the same pattern one level lower, keyed by
                            ' the new ProdutoEntrada.
                            Dim NovoEntradaProdArmazem As New DALSASE.EntradaProdutoArmazem(0)
                            NovoEntradaProdArmazem.Fk_ProdutoEntrada = NovoProduEntrada.Pk_ProdutoEntrada
                            NovoEntradaProdArmazem.Fk_Armazem = UT.TryGetValue(Of Integer)(rowEntradaProdArmazem.Item("FK_Armazem"), 0)
                            NovoEntradaProdArmazem.QuantidadeEntrada = UT.TryGetValue(Of Double)(rowEntradaProdArmazem.Item("QuantidadeEntrada"), 0)
                            NovoEntradaProdArmazem.Save("Novo Ano " & AnoNovo & "")
                        Next
                    Next
                    ' The needs-value links keep their original Fk_RelacaoNecessidadesValor, so
                    ' they still point at previous-year needs-list products.
                    Dim dsRelProdRelNec As DataSet = DB.Select(DALSASE.EncargoProdutoRelNecessidadesProduto.Columns.Fk_RelacaoNecessidadesValor, DALSASE.EncargoProdutoRelNecessidadesProduto.Columns.QuantidadeUsada).From(DALSASE.EncargoProdutoRelNecessidadesProduto.Schema).Where(DALSASE.EncargoProdutoRelNecessidadesProduto.Columns.Fk_EncargoProduto).IsEqualTo(drEncargosProduto.Try(DALSASE.EncargoProduto.Columns.Pk_EncargoProduto, 0)).ExecuteDataSet
                    For Each drRelProdRelNec As DataRow In dsRelProdRelNec.Tables(0).Rows
                        Dim NovoProdRelNec As New DALSASE.EncargoProdutoRelNecessidadesProduto(0)
                        NovoProdRelNec.Fk_EncargoProduto = NovoEncargoProduto.Pk_EncargoProduto
                        NovoProdRelNec.Fk_RelacaoNecessidadesValor = drRelProdRelNec.Try(DALSASE.EncargoProdutoRelNecessidadesProduto.Columns.Fk_RelacaoNecessidadesValor, 0)
                        NovoProdRelNec.QuantidadeUsada = drRelProdRelNec.Try(Of Double)(DALSASE.EncargoProdutoRelNecessidadesProduto.Columns.QuantidadeUsada, 0)
                        NovoProdRelNec.Save("Novo Ano " & AnoNovo & "")
                    Next
                Next

                ' With accounting, the copied Encargo is written there as a DTO whose unset dates
                ' are "01-01-1900". Its postings are copied using the value from
                ' GetUltimoNumLancamentoPOCContabilidade, and the old-to-new key pair is recorded
                ' under COMPROMISSOS_SASE.
                If TemContabilidade Then
                    Dim PKEncCont As Integer = 0
                    If NovoEncargo.Fk_EncargoEstornadoHasValue Then PKEncCont = NovoEncargo.Fk_EncargoEstornado
                    ' Only the fields set above come from the copy. The others are read from
                    ' NovoEncargo as they stand after Save.
                    Dim DTOEncargoCont As New DTOEncargo(NovoEncargo.Pk_Encargo, NovoEncargo.NumeroRequisicao, NovoEncargo.CodigoRequisicao,
                                                         NovoEncargo.NumeroRDF, NovoEncargo.CodigoRDF, "01-01-1900", "01-01-1900",
                                                         NovoEncargo.Fk_Fornecedor, "", NovoEncargo.ValorTotalSemIva, NovoEncargo.ValorTotalIva,
                                                         NovoEncargo.ValorTotalComIva, NovoEncargo.Fk_FolhaCofreMovimento, 0, "01-01-1900", NovoEncargo.NumeroFatura,
                                                         NovoEncargo.Fk_FormaPagamento, "01-01-1900", "", NovoEncargo.Fk_Setor, "Setor", NovoEncargo.NumeroDeCompromisso,
                                                         "01-01-1900", New List(Of DTODocumentosEncargo),
                                                         NovoEncargo.Fk_ClEconomica, NovoEncargo.ClEconomica, NovoEncargo.Ff, NovoEncargo.Atividade, NovoEncargo.NumAutorizacao,
                                                         "01-01-1900", NovoEncargo.Observacoes,
                                                         NovoEncargo.Fk_RubricaColuna6, NovoEncargo.ExtraOrcamental, NovoEncargo.Fk_Folio, PKEncCont, NovoEncargo.NumExtraO,
                                                         NovoEncargo.ValorTotalSemIvaInicial, NovoEncargo.ValorTotalIvaInicial, NovoEncargo.ValorTotalComIvaInicial)

                    CSC.GravaEncargoContabilidade(DTOEncargoCont, -1, AnoNovo, UtilizadorLOG)
                    CSC.CopiaLancamentosEncargosParaContabilidade(AnoNovo, Pk_Encargo, PKNovoAno, NovoEncargo.Pk_Encargo, UtilizadorLOG)
                    CSC.GravaRegistoCopiaContabilidade("COMPROMISSOS_SASE", AnoAnterior, Pk_Encargo, AnoNovo, NovoEncargo.Pk_Encargo, UtilizadorLOG)
                End If
            Next
        End Sub
        ''' <summary>
        ''' With accounting, returns a copy of the needs-list rows with an extra NumCabimento
        ''' column, sorted by that number and then by Numero. Otherwise, or without a key column,
        ''' the input table is returned unchanged.
        ''' </summary>
        Private Function CriaDataTableRelacaoNecComNumeroCabimento(DTRelacaoNecessidades As DataTable, AnoAnterior As Integer, AnoNovo As Integer, TemContabilidade As Boolean) As DataTable
            If Not TemContabilidade Then Return DTRelacaoNecessidades
            Dim DTResultado As New DataTable
            If Not DTRelacaoNecessidades.Columns.Contains(DALSASE.RelacaoNecessidade.Columns.Pk_RelacaoNecessidade) Then Return DTRelacaoNecessidades
            Dim CSC As New ComunicacaoContabilidadeService
            ' Cabimento numbers for AnoAnterior are taken from the accounting side, keyed by
            ' RelacaoNecessidade key.
            Dim DCCabimentos As Dictionary(Of Integer, DTODadosCabimento) = CSC.GetDcCabimentosSASE(AnoAnterior)
            For Each DC As DataColumn In DTRelacaoNecessidades.Columns
                DTResultado.Columns.Add(New DataColumn(DC.ColumnName, DC.DataType))
            Next
            ' The column is added only if the source lacks it, so a source that already has
            ' NumCabimento keeps its own column type.
            If Not DTResultado.Columns.Contains("NumCabimento") Then
                DTResultado.Columns.Add("NumCabimento", GetType(Integer))
            End If
            DTResultado.AcceptChanges()
            For Each DRNec As DataRow In DTRelacaoNecessidades.Rows
                Dim PKRelNec As Integer = DRNec.Try(DALSASE.RelacaoNecessidade.Columns.Pk_RelacaoNecessidade, 0)
                Dim Numero As Integer = 0
                ' Rows without a cabimento get 0 and so sort ahead of all numbered ones. Example:
                ' numbers 0, 3, 1 come out in the order 0, 1, 3.
                If DCCabimentos.ContainsKey(PKRelNec) Then Numero = DCCabimentos(PKRelNec).NumeroCabimento
                DTResultado.ImportRow(DRNec)
                DTResultado.Rows(DTResultado.Rows.Count - 1)("NumCabimento") = Numero
            Next
            DTResultado = DTResultado.Sort("NumCabimento," & DALSASE.RelacaoNecessidade.Columns.Numero, True).ToTable
            DTResultado.AcceptChanges()
            Return DTResultado
        End Function
        ''' <summary>
        ''' Copies the school's open RelacaoNecessidade rows of AnoAnterior into AnoNovo with fresh
        ''' numbers and their product lines. Lists already used by an Encargo or a purchase request
        ''' are skipped.
        ''' </summary>
        Public Sub CreateNovoAno_TabelaRelacaoNecessidades(ByVal IDEscola As Integer, ByVal AnoAnterior As Integer, ByVal AnoNovo As Integer, ByVal UtilizadorLOG As String, ByVal TemContabilidade As Boolean)
            Dim RN As New DALSASE.RelacaoNecessidade(DALSASE.RelacaoNecessidade.Columns.AnoEconomico, AnoNovo)
            ' Any RelacaoNecessidade already in AnoNovo, from any school, stops the copy.
            If Not RN.IsNew Then Exit Sub

            Dim dt As DataTable = DB.Select.From(DALSASE.RelacaoNecessidade.Schema).Where(DALSASE.RelacaoNecessidade.Columns.AnoEconomico).IsEqualTo(AnoAnterior).And(DALSASE.RelacaoNecessidade.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALSASE.RelacaoNecessidade.Columns.Encerrada).IsEqualTo(0).OrderAsc(DALSASE.RelacaoNecessidade.Columns.Numero).ExecuteDataSet.Tables(0)

            ' With accounting, the rows are re-sorted by cabimento number, which decides the order
            ' of the new numbers.
            If TemContabilidade Then
                dt = CriaDataTableRelacaoNecComNumeroCabimento(dt, AnoAnterior, AnoNovo, TemContabilidade)
            End If

            'RELAÇÕES DE NECESSIDADE USADAS PARA ENCARGOS
            Dim dtRelNecRequisitadas As DataTable = DB.Select(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_RelacaoNecessidade).From(DALSASE.EncargoProdutoRelNecessidadesProduto.Schema) _
                .InnerJoin(DALSASE.RelacaoNecessidadesProduto.Pk_RelacaoNecessidadeProdutoColumn, DALSASE.EncargoProdutoRelNecessidadesProduto.Fk_RelacaoNecessidadesValorColumn) _
                .InnerJoin(DALSASE.RelacaoNecessidade.Pk_RelacaoNecessidadeColumn, DALSASE.RelacaoNecessidadesProduto.Fk_RelacaoNecessidadeColumn) _
                .Where(DALSASE.RelacaoNecessidade.Columns.AnoEconomico).IsEqualTo(AnoAnterior).ExecuteDataSet.Tables(0)
            ' Lists whose products are linked to any Encargo product in AnoAnterior are excluded.
            ' This query and the purchase-request one below do not filter by school.
            Dim listRels As List(Of Integer) = dtRelNecRequisitadas.Distinct(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_RelacaoNecessidade)

            'RELAÇÕES DE NECESSIDADE USADAS PARA PEDIDO DE COMPRA
            Dim DTPedidosCompra As DataTable = DB.Select(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_RelacaoNecessidade).From(DALSASE.RelacaoNecessidade.Schema) _
                .InnerJoin(DALSASE.RelacaoNecessidadesProduto.Fk_RelacaoNecessidadeColumn, DALSASE.RelacaoNecessidade.Pk_RelacaoNecessidadeColumn) _
                .Where(DALSASE.RelacaoNecessidade.Columns.AnoEconomico).IsEqualTo(AnoAnterior) _
                .And(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_Requisicao).IsNotEqualTo(0).ExecuteDataSet.Tables(0)
            ' Lists with a product carrying a non-zero Fk_Requisicao are also excluded. A key may
            ' appear in both sources, which only matters for the Contains test.
            If DTPedidosCompra.Rows.Count > 0 Then
                listRels.AddRange(DTPedidosCompra.Distinct(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_RelacaoNecessidade))
            End If

            Dim NumeroNecessidade As Integer = 0
            Dim CSC As New ComunicacaoContabilidadeService
            Dim PKRelNecNovoAno As Integer = 0
            ' With accounting, the numbers continue from the last one used in the new year.
            ' Otherwise numbering restarts at 1.
            If TemContabilidade Then
                PKRelNecNovoAno = CSC.GetUltimoNumLancamentoPOCContabilidade(AnoNovo, IDEscola)
                NumeroNecessidade = CSC.GetUltimoNumeroRelacaoNecessidade(AnoNovo)
            End If
            For Each DR As DataRow In dt.Rows
                Dim Pk_RelacaoNecessidades As Integer = DR.Try(DALSASE.RelacaoNecessidade.Columns.Pk_RelacaoNecessidade, 0)
                ' The counter only advances for lists actually copied, so the new numbers have no
                ' gaps.
                If listRels.Contains(Pk_RelacaoNecessidades) Then Continue For
                NumeroNecessidade += 1
                Dim NovaRelNec As New DALSASE.RelacaoNecessidade(0)
                NovaRelNec.Fk_Escola = IDEscola
                NovaRelNec.AnoEconomico = AnoNovo
                NovaRelNec.Numero = NumeroNecessidade
                NovaRelNec.Codigo = DR.Try(Of String)(DALSASE.RelacaoNecessidade.Columns.Codigo, "")
                NovaRelNec.Fk_Requisitante = DR.Try(DALSASE.RelacaoNecessidade.Columns.Fk_Requisitante, 0)
                'FORCA ANO ECONOMICO PARA NÃO FICAR COM DÉCIMAS DEVIDO A FUSOS HORÁRIOS
                NovaRelNec.DataRelacao = UT_CDate(AnoNovo)
                ' Each optional date is set only when the original had one, and always as 1
                ' January of the new year.
                If Not DR.Item(DALSASE.RelacaoNecessidade.Columns.DataEconomato) Is DBNull.Value Then
                    'FORCA ANO ECONOMICO PARA NÃO FICAR COM DÉCIMAS DEVIDO A FUSOS HORÁRIOS
                    NovaRelNec.DataEconomato = UT_CDate(AnoNovo)
                End If
                NovaRelNec.ObservacoesRelacao = DR.Try(Of String)(DALSASE.RelacaoNecessidade.Columns.ObservacoesRelacao, "")
                NovaRelNec.ObservacoesEconomato = DR.Try(Of String)(DALSASE.RelacaoNecessidade.Columns.ObservacoesEconomato, "")
                NovaRelNec.ObservacoesCabimentacao = DR.Try(Of String)(DALSASE.RelacaoNecessidade.Columns.ObservacoesCabimentacao, "")

                If Not DR.Item(DALSASE.RelacaoNecessidade.Columns.DataCabimentacao) Is DBNull.Value Then
                    'FORCA ANO ECONOMICO PARA NÃO FICAR COM DÉCIMAS DEVIDO A FUSOS HORÁRIOS
                    NovaRelNec.DataCabimentacao = UT_CDate(AnoNovo)
                End If
                If Not DR.Item(DALSASE.RelacaoNecessidade.Columns.DataAutorizacao) Is DBNull.Value Then
                    'FORCA ANO ECONOMICO PARA NÃO FICAR COM DÉCIMAS DEVIDO A FUSOS HORÁRIOS
                    NovaRelNec.DataAutorizacao = UT_CDate(AnoNovo)
                End If
                NovaRelNec.ObservacoesAutorizacao = DR.Try(Of String)(DALSASE.RelacaoNecessidade.Columns.ObservacoesAutorizacao, "")
                NovaRelNec.Encerrada = False
                NovaRelNec.Fk_ClEconomica = DR.Try(DALSASE.RelacaoNecessidade.Columns.Fk_ClEconomica, 0)
                NovaRelNec.ClEconomica = DR.Try(DALSASE.RelacaoNecessidade.Columns.ClEconomica, "")
                NovaRelNec.Fk_Sector = DR.Try(DALSASE.RelacaoNecessidade.Columns.Fk_Sector, 0)
                NovaRelNec.Ff = DR.Try(DALSASE.RelacaoNecessidade.Columns.Ff, "")
                NovaRelNec.Atividade = DR.Try(DALSASE.RelacaoNecessidade.Columns.Atividade, "")
                NovaRelNec.Fk_Folio = DR.Try(DALSASE.RelacaoNecessidade.Columns.Fk_Folio, 0)
                ' The audit text joins the year and user, cut to its first 50 characters by Mid.
                NovaRelNec.Save(Mid("Novo Ano " & AnoNovo & "-" & UtilizadorLOG & "", 1, 50))
                'PRODUTOS DA RELAÇÃO DE NECESSIDADE
                Dim dsRelNecProd As DataSet = DB.Select.From(DALSASE.RelacaoNecessidadesProduto.Schema).Where(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_RelacaoNecessidade).IsEqualTo(Pk_RelacaoNecessidades).ExecuteDataSet
                ' Cabimento becomes True when any product line of the list has the flag, which
                ' decides below whether the list gets a cabimento number.
                Dim Cabimento As Boolean = False
                For Each drRelNecProd As DataRow In dsRelNecProd.Tables(0).Rows
                    Dim NovaRelNecProd As New DALSASE.RelacaoNecessidadesProduto(0)
                    NovaRelNecProd.Fk_RelacaoNecessidade = NovaRelNec.Pk_RelacaoNecessidade
                    NovaRelNecProd.Fk_Produto = drRelNecProd.Try(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_Produto, 0)
                    NovaRelNecProd.Quantidade = drRelNecProd.Try(Of Double)(DALSASE.RelacaoNecessidadesProduto.Columns.Quantidade, 0)
                    NovaRelNecProd.ValorUnitario = drRelNecProd.Try(Of Double)(DALSASE.RelacaoNecessidadesProduto.Columns.ValorUnitario, 0)
                    NovaRelNecProd.Stock = drRelNecProd.Try(Of Double)(DALSASE.RelacaoNecessidadesProduto.Columns.Stock, 0)
                    NovaRelNecProd.Fk_Rdf = drRelNecProd.Try(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_Rdf, 0)
                    NovaRelNecProd.Cabimento = drRelNecProd.Try(Of Boolean)(DALSASE.RelacaoNecessidadesProduto.Columns.Cabimento, False)
                    NovaRelNecProd.Autorizacao = drRelNecProd.Try(Of Boolean)(DALSASE.RelacaoNecessidadesProduto.Columns.Autorizacao, False)
                    NovaRelNecProd.Fk_Requisicao = drRelNecProd.Try(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_Requisicao, 0)
                    NovaRelNecProd.Fk_Iva = drRelNecProd.Try(DALSASE.RelacaoNecessidadesProduto.Columns.Fk_Iva, 0)
                    NovaRelNecProd.ValorTotalComIva = drRelNecProd.Try(Of Double)(DALSASE.RelacaoNecessidadesProduto.Columns.ValorTotalComIva, 0)
                    Dim TempCabimento As Boolean = drRelNecProd.Try(Of Boolean)(DALSASE.RelacaoNecessidadesProduto.Columns.Cabimento, False)
                    NovaRelNecProd.Save(Mid("Novo Ano " & AnoNovo & "-" & UtilizadorLOG & "", 1, 50))
                    ' The flag is read from the source row, not the saved copy, though both hold
                    ' the same value.
                    If TempCabimento Then Cabimento = True
                Next
                If TemContabilidade Then
                    'INSERE A RELAÇÃO DE NECESSIDADES NA CONTABILIDADE
                    Dim NumeroCabimento As Integer = 0
                    ' The next number is the last used for the new year plus one. Lists without
                    ' any cabimento product get 0.
                    If Cabimento Then NumeroCabimento = CSC.GetUltimoNumeroCabimentoRelNec(AnoNovo) + 1
                    Dim DTO_RN As New DTORelacaoNecessidades(NovaRelNec.Pk_RelacaoNecessidade, NovaRelNec.Fk_Requisitante,
                                                             NovaRelNec.Fk_Sector, -1, "", NovaRelNec.Numero, "", "01-01-1900",
                                                             "01-01-1900", "01-01-1900", "01-01-1900", 0, 0,
                                                             NovaRelNec.ObservacoesRelacao, NovaRelNec.ObservacoesEconomato, NovaRelNec.ObservacoesCabimentacao,
                                                             NovaRelNec.ObservacoesAutorizacao,
                                                             AnoNovo, NovaRelNec.Atividade, NovaRelNec.Ff, NovaRelNec.Fk_ClEconomica, NovaRelNec.ClEconomica,
                                                             NovaRelNec.Encerrada, 0, NovaRelNec.Fk_Folio, NumeroCabimento)
                    ' The accounting side receives the new list as a DTO with 1900 placeholder
                    ' dates. Its postings are then copied from the old key to the new one, and the
                    ' pair is recorded under RELNECESSIDADES_SASE.
                    CSC.GravaRelacaoNecessidades(DTO_RN, -1, AnoNovo, UtilizadorLOG)
                    'CHAMA O PROCEDIMENTO QUE COPIA OS LANÇAMENTOS DA RELAÇÃO DE NECESSIDADES PARA A CONTABILIDADE
                    CSC.CopiaLancamentosRelNecParaContabilidade(AnoNovo, Pk_RelacaoNecessidades, PKRelNecNovoAno, NovaRelNec.Pk_RelacaoNecessidade, "")

                    CSC.GravaRegistoCopiaContabilidade("RELNECESSIDADES_SASE",
                                                       AnoAnterior, Pk_RelacaoNecessidades,
                                                       AnoNovo, NovaRelNec.Pk_RelacaoNecessidade,
                                                       UtilizadorLOG)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns 1 January of the given year through UtilService.CDateMinha. Every copied date
        ''' above uses this one value.
        ''' </summary>
        Private Shared Function UT_CDate(ByVal AnoNovo As Integer) As Date
            Return TalroZo.GLOBAL_.UtilService.CDateMinha("01-01-" & AnoNovo).Date
        End Function
        ''' <summary>
        ''' Returns the school's highest year number below 9999, or 0 when it has none.
        ''' </summary>
        Public Function GetUltimoAnoEconomico(ByVal IDEscola As Integer) As Integer
            ' The filter on AnoEconomicoXColumn.QualifiedName excludes rows with a year of 9999 or
            ' more from the maximum.
            Dim Dataset As DataSet = DB.Select(DALSASE.AnoEconomico.Columns.AnoEconomicoX).From(DALSASE.AnoEconomico.Schema) _
               .Where(DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(IDEscola) _
               .And(DALSASE.AnoEconomico.AnoEconomicoXColumn.QualifiedName).IsLessThan(9999) _
               .OrderDesc(DALSASE.AnoEconomico.Columns.AnoEconomicoX).ExecuteDataSet

            Dim u As New TalroZo.GLOBAL_.UtilService
            If Dataset.Tables(0).Rows.Count <> 0 Then
                Return u.TryGetValue(Of Integer)(Dataset.Tables(0).Rows(0).Item(0), 0)
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Returns True when the first row found for that year number, from any school, has a
        ''' non-zero SaldoInicialTotal. A missing row or a null total gives False.
        ''' </summary>
        Public Function CheckAnoEconomicoTemValor(ByVal Ano As Integer) As Boolean
            Dim u As New TalroZo.GLOBAL_.UtilService
            Dim anoecomico As DataSet = DB.Select(DALSASE.AnoEconomico.Columns.SaldoInicialTotal).From(DALSASE.AnoEconomico.Schema) _
                .Where(DALSASE.AnoEconomico.Columns.AnoEconomicoX).IsEqualTo(Ano).ExecuteDataSet
            If anoecomico.Tables(0).Rows.Count <> 0 Then
                Dim SInicial = u.TryGetValue(Of Double)(anoecomico.Tables(0).Rows(0).Item(0), 0)
                If SInicial = 0 Then
                    Return False
                End If
                Return True
            End If
            Return False
        End Function
    End Class
End Namespace
