' Keeps a school's daily cash-book sheets. Each school and date has one FolhaCofrePrincipal
' header, which holds FolhaCofreMovimento lines. Each line carries four amount columns
' (receipts/expenses debit and credit, bank debit and credit) and a document number that runs
' through the whole year. Read methods return the lines of a day or a date range, preceded by an
' opening-balance row from Get_SaldoAnterior. Save methods get or create the header, reserve a
' number through Get_NumDoc (which shifts later numbers forward with Set_NDocFowardReleasing),
' save the lines and, for payments, mark the linked encargos as paid. Del_Movimento reverses this:
' it unmarks the encargos, deletes the linked rows and child lines, closes the numbering gap and
' drops a header that is left empty.
Imports InovarDal
Imports InovarDal.DALSASE
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsSASE
Imports TalroZo.GLOBAL_

Namespace SASE
    ''' <summary>
    ''' The class has no fields, so it keeps no state between calls. A line whose
    ''' Fk_FolhaCofreMovimento points at another line is a detail of that parent, and most methods
    ''' below treat the parent and its details as one group.
    ''' </summary>
    Public Class FolhaCofreService
        ''' <summary>
        ''' Returns every line of the school in which any one of the four amount columns equals
        ''' valor. Each line comes with its sector and its header's date, ordered by NumDoc. Unlike
        ''' Get_Movimentos, it adds no opening-balance row.
        ''' </summary>
        Public Function Get_MovimentosValorEspecifico(ByVal pkEscola As Integer, ByVal valor As Double) As List(Of DTOFolhaCofreMovimento)
            Dim res As New List(Of DTOFolhaCofreMovimento)
            Dim valorString As String
            Dim sSQL As String

            ' Double.ToString uses the current culture, so 12.5 can come out as "12,5". The comma
            ' is swapped for a dot so the parameter always reaches the database as "12.5".
            valorString = valor.ToString
            valorString = valorString.Replace(",", ".")

            ' The SubSonic builder only produces the SELECT/FROM/JOIN text, and the WHERE is
            ' appended by hand so it can use named parameters inside an OR group. Every column
            ' gets a plain alias so the DataRows.Try calls below can read it by name.
            sSQL = DB _
            .Select(FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento & " Pk_FolhaCofreMovimento",
                    FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento & " Fk_FolhaCofreMovimento",
                    FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal & " Fk_FolhaCofrePrincipal",
                    FolhaCofreMovimento.Columns.DescricaoMovimento & " DescricaoMovimento",
                    FolhaCofreMovimento.Columns.NumDoc & " NumDoc",
                    FolhaCofreMovimento.Columns.Fk_Sector & " Fk_Sector",
                    Sector.Columns.AbreviaturaSector & " AbreviaturaSector",
                    Sector.Columns.DescricaoSector & " DescricaoSector",
                    FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito",
                    FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito",
                    FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito",
                    FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito",
                    FolhaCofrePrincipal.Columns.Data & " Data",
                    FolhaCofreMovimento.Columns.Observacoes & " Observacoes",
                    FolhaCofreMovimento.Columns.Fk_TipoMovimentoFolhaCofre & " FKTipoMovimento") _
                    .From(FolhaCofrePrincipal.Schema) _
                    .InnerJoin(FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn) _
                    .LeftOuterJoin(Sector.Pk_SectorColumn, FolhaCofreMovimento.Fk_SectorColumn) _
                    .BuildSqlStatement
            ' The four OR conditions sit inside parentheses. Without them, AND would bind only to
            ' the first comparison, and lines of other schools would match the other three.
            sSQL &= " Where " & FolhaCofrePrincipal.Columns.Fk_Escola & " = @pkEscola  "
            sSQL &= "And ( " & FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " = @valordecimal  "
            sSQL &= "Or " & FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " = @valordecimal  "
            sSQL &= "Or " & FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " = @valordecimal  "
            sSQL &= "Or " & FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " = @valordecimal )  "

            sSQL &= "Order by " & FolhaCofreMovimento.Columns.NumDoc & " asc"

            ' Both parameters are bound by name. The amount is sent as the dot-formatted text
            ' built above rather than as a Double.
            Dim t As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL, SQL.Parameter("pkEscola", pkEscola),
                                       SQL.Parameter("valordecimal", valorString))
            ' DataRows.Try supplies a default for any missing or null column: 0, "", or 1 January
            ' 1900 for the date. The DTO constructor takes DescricaoSector after Data, not next to
            ' AbreviaturaSector, so keep this argument order when adding columns.
            For Each r As DataRow In t.Rows
                res.Add(
                    New DTOFolhaCofreMovimento _
                (DataRows.Try(r, "Pk_FolhaCofreMovimento", 0), DataRows.Try(r, "Fk_FolhaCofreMovimento", 0), DataRows.Try(r, "Fk_FolhaCofrePrincipal", 0), DataRows.Try(Of String)(r, "DescricaoMovimento", ""), DataRows.Try(r, "NumDoc", 0), DataRows.Try(r, "Fk_Sector", 0), DataRows.Try(Of String)(r, "AbreviaturaSector", ""), DataRows.Try(Of Double)(r, "ReceitasDespesasDebito", 0), DataRows.Try(Of Double)(r, "ReceitasDespesasCredito", 0), DataRows.Try(Of Double)(r, "MovimentoBancarioDebito", 0), DataRows.Try(Of Double)(r, "MovimentoBancarioCredito", 0), DataRows.Try(Of Date)(r, "Data", New Date(1900, 1, 1)), DataRows.Try(Of String)(r, "DescricaoSector", ""), DataRows.Try(Of String)(r, "Observacoes", ""), DataRows.Try(r, "FKTipoMovimento", 0))
                )

            Next

            Return res
        End Function

        ''' <summary>
        ''' Returns one day's sheet for a school. The first element is a synthetic opening-balance
        ''' row, followed by that day's lines in NumDoc order.
        ''' </summary>
        Public Function Get_Movimentos(ByVal data As Date, ByVal pkEscola As Integer, ByVal sAnteriorD As Double, ByVal sAnteriorC As Double) As List(Of DTOFolhaCofreMovimento)
            Dim res As New List(Of DTOFolhaCofreMovimento)
            Dim t As DataTable
            Dim service As UtilService
            Dim saldoAnteriorDebito As Double = sAnteriorD
            Dim saldoAnteriorCredito As Double = sAnteriorC, SaldoAnt As DTOFolhaCofreSaldo

            ' When either supplied balance is zero, both balances are recomputed from the start of
            ' the year up to the day before. The supplied values are passed on: if sAnteriorD=100
            ' and sAnteriorC=0, Get_SaldoAnterior starts from 100/0 instead of the year's stored
            ' opening balance, then adds the year's lines.
            If sAnteriorC = 0 OrElse sAnteriorD = 0 Then
                SaldoAnt = Get_SaldoAnterior(data.Year, data, pkEscola, sAnteriorD, sAnteriorC)
                ' Get_SaldoAnterior puts the net cash balance in ReceitasDespesasDebito and the
                ' net bank balance in MovimentoBancarioCredito, leaving the other two fields at
                ' zero. Those are the only two fields read here.
                saldoAnteriorDebito = SaldoAnt.ReceitasDespesasDebito
                saldoAnteriorCredito = SaldoAnt.MovimentoBancarioCredito
            End If

            ' The opening-balance row uses -1 for its keys and NumDoc, which no saved line has, so
            ' callers can tell it apart. The cash balance goes in the receipts-debit slot and the
            ' bank balance in the bank-credit slot, dated on the requested day.
            res.Add(New DTOFolhaCofreMovimento(-1, -1, -1, "SALDO ANTERIOR", -1, -1, "", saldoAnteriorDebito, 0, 0, saldoAnteriorCredito, data, "", "", 0))

            ' The header date is compared with data.Date. Headers are always created with a
            ' midnight date by Get_PKFolhaCofrePrincipal, so a time part on the argument does not
            ' stop the match.
            t = DB.Select(FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento & " Pk_FolhaCofreMovimento",
                          FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento & " Fk_FolhaCofreMovimento",
                          FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal & " Fk_FolhaCofrePrincipal",
                          FolhaCofreMovimento.Columns.DescricaoMovimento & " DescricaoMovimento",
                          FolhaCofreMovimento.Columns.NumDoc & " NumDoc",
                          FolhaCofreMovimento.Columns.Fk_Sector & " Fk_Sector",
                          Sector.Columns.AbreviaturaSector & " AbreviaturaSector",
                          Sector.Columns.DescricaoSector & " DescricaoSector",
                          FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito",
                          FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito",
                          FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito",
                          FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito",
                          FolhaCofrePrincipal.Columns.Data & " Data",
                          FolhaCofreMovimento.Columns.Observacoes & " Observacoes",
                          FolhaCofreMovimento.Columns.Fk_TipoMovimentoFolhaCofre & " FKTipoMovimento") _
                .From(FolhaCofrePrincipal.Schema) _
                .InnerJoin(FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn) _
                .LeftOuterJoin(Sector.Pk_SectorColumn, FolhaCofreMovimento.Fk_SectorColumn) _
                .Where(FolhaCofrePrincipal.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                .And(FolhaCofrePrincipal.Columns.Data).IsEqualTo(data.Date) _
                .OrderAsc(FolhaCofreMovimento.Columns.NumDoc) _
                .ExecuteDataSet.Tables(0)
            service = New UtilService

            ' Rows are mapped with the same defaults and argument order as in
            ' Get_MovimentosValorEspecifico.
            For Each r As DataRow In t.Rows
                res.Add(
                    New DTOFolhaCofreMovimento _
                    (DataRows.Try(r, "Pk_FolhaCofreMovimento", 0), DataRows.Try(r, "Fk_FolhaCofreMovimento", 0), DataRows.Try(r, "Fk_FolhaCofrePrincipal", 0), DataRows.Try(Of String)(r, "DescricaoMovimento", ""), DataRows.Try(r, "NumDoc", 0), DataRows.Try(r, "Fk_Sector", 0), DataRows.Try(Of String)(r, "AbreviaturaSector", ""), DataRows.Try(Of Double)(r, "ReceitasDespesasDebito", 0), DataRows.Try(Of Double)(r, "ReceitasDespesasCredito", 0), DataRows.Try(Of Double)(r, "MovimentoBancarioDebito", 0), DataRows.Try(Of Double)(r, "MovimentoBancarioCredito", 0), DataRows.Try(Of Date)(r, "Data", New Date(1900, 1, 1)), DataRows.Try(Of String)(r, "DescricaoSector", ""), DataRows.Try(Of String)(r, "Observacoes", ""), DataRows.Try(r, "FKTipoMovimento", 0))
                )

            Next

            Return res
        End Function


        ''' <param name="sAnteriorD">Pode receber o mínimo de todos os saldos anteriores para gerar a almofada de segurança. Quando NULO, o saldo anterior corresponde ao cálculo do SubSonic e não retira almofada de
        ''' segurança.</param>
        ''' <param name="sAnteriorC">Pode receber o mínimo de todos os saldos anteriores para gerar a almofada de segurança. Quando NULO, o saldo anterior corresponde ao cálculo do SubSonic e não retira almofada de
        ''' segurança.</param>
        Public Function Get_Movimentos(ByVal diainicial As Date, ByVal diafinal As Date, ByVal pkEscola As Integer, ByVal sAnteriorD As Double, ByVal sAnteriorC As Double) As List(Of DTOFolhaCofreMovimento)
            ' Range version of Get_Movimentos. The opening balance is computed as of diainicial,
            ' and the lines cover every header dated from diainicial to diafinal inclusive. All
            ' lines are ordered by the year-wide NumDoc alone, not grouped by date first.
            Dim res As New List(Of DTOFolhaCofreMovimento)
            Dim t As DataTable
            Dim service As UtilService

            Dim saldoAnteriorDebito As Double = sAnteriorD
            Dim saldoAnteriorCredito As Double = sAnteriorC, SaldoAnt As DTOFolhaCofreSaldo

            ' The same balance rule as the single-day overload, applied at the first day of the
            ' range.
            If sAnteriorC = 0 OrElse sAnteriorD = 0 Then
                SaldoAnt = Get_SaldoAnterior(diainicial.Year, diainicial, pkEscola, sAnteriorD, sAnteriorC)
                saldoAnteriorDebito = SaldoAnt.ReceitasDespesasDebito
                saldoAnteriorCredito = SaldoAnt.MovimentoBancarioCredito

            End If

            ' The opening-balance row is dated diainicial, so it precedes every day in the range.
            res.Add(New DTOFolhaCofreMovimento(-1, -1, -1, "SALDO ANTERIOR", -1, -1, "", saldoAnteriorDebito, 0, 0, saldoAnteriorCredito, diainicial, "", "", 0))

            t = DB.Select(FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento & " Pk_FolhaCofreMovimento",
                          FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento & " Fk_FolhaCofreMovimento",
                          FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal & " Fk_FolhaCofrePrincipal",
                          FolhaCofreMovimento.Columns.DescricaoMovimento & " DescricaoMovimento",
                          FolhaCofreMovimento.Columns.NumDoc & " NumDoc",
                          FolhaCofreMovimento.Columns.Fk_Sector & " Fk_Sector",
                          Sector.Columns.AbreviaturaSector & " AbreviaturaSector",
                          Sector.Columns.DescricaoSector & " DescricaoSector",
                          FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito",
                          FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito",
                          FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito",
                          FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito",
                          FolhaCofrePrincipal.Columns.Data & " Data",
                          FolhaCofreMovimento.Columns.Observacoes & " Observacoes",
                          FolhaCofreMovimento.Columns.Fk_TipoMovimentoFolhaCofre & " FKTipoMovimento") _
                .From(FolhaCofrePrincipal.Schema) _
                .InnerJoin(FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn) _
                .LeftOuterJoin(Sector.Pk_SectorColumn, FolhaCofreMovimento.Fk_SectorColumn) _
                .Where(FolhaCofrePrincipal.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                .And(FolhaCofrePrincipal.Columns.Data).IsBetweenAnd(diainicial.Date, diafinal.Date) _
                .OrderAsc(FolhaCofreMovimento.Columns.NumDoc) _
                .ExecuteDataSet.Tables(0)
            service = New UtilService

            ' Unlike the single-day overload, the row date is cut to its date part before it goes
            ' into the DTO.
            For Each r As DataRow In t.Rows
                res.Add(
                    New DTOFolhaCofreMovimento _
                    (DataRows.Try(r, "Pk_FolhaCofreMovimento", 0), DataRows.Try(r, "Fk_FolhaCofreMovimento", 0), DataRows.Try(r, "Fk_FolhaCofrePrincipal", 0), DataRows.Try(Of String)(r, "DescricaoMovimento", ""), DataRows.Try(r, "NumDoc", 0), DataRows.Try(r, "Fk_Sector", 0), DataRows.Try(Of String)(r, "AbreviaturaSector", ""), DataRows.Try(Of Double)(r, "ReceitasDespesasDebito", 0), DataRows.Try(Of Double)(r, "ReceitasDespesasCredito", 0), DataRows.Try(Of Double)(r, "MovimentoBancarioDebito", 0), DataRows.Try(Of Double)(r, "MovimentoBancarioCredito", 0), DataRows.Try(Of Date)(r, "Data", New Date(1900, 1, 1)).Date, DataRows.Try(Of String)(r, "DescricaoSector", ""), DataRows.Try(Of String)(r, "Observacoes", ""), DataRows.Try(r, "FKTipoMovimento", 0))
                )

            Next

            Return res
        End Function

        ''' <summary>
        ''' Find-or-create: returns the header key for the school and date, saving a new header when
        ''' none exists. Every save method calls this, so the first line of a new day creates its
        ''' sheet.
        ''' </summary>
        Private Function Get_PKFolhaCofrePrincipal(ByVal data As Date, ByVal pkEscola As Integer) As Integer

            Dim res As FolhaCofrePrincipal =
                    DB.Select().From(FolhaCofrePrincipal.Schema) _
                        .Where(FolhaCofrePrincipal.Columns.Data).IsEqualTo(data.Date) _
                        .And(FolhaCofrePrincipal.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                        .ExecuteSingle(Of FolhaCofrePrincipal)()
            ' ExecuteSingle yields Nothing when no header matches. The new header is saved before
            ' any line exists, so an aborted save can leave an empty header; Del_Movimento removes
            ' such headers through CheckFolhaCofrePrincipalSemRegistos.
            If res Is Nothing Then

                res = New FolhaCofrePrincipal
                res.Data = data.Date
                res.Fk_Escola = pkEscola
                res.Save()
            End If
            Return res.Pk_FolhaCofrePrincipal
        End Function

        ''' <summary>
        ''' Same lookup as Get_PKFolhaCofrePrincipal, but it never inserts, so callers that only
        ''' read can use it without leaving an empty header behind.
        ''' </summary>
        Public Function Get_PKFolhaCofrePrincipalSemCriar(ByVal data As Date, ByVal pkEscola As Integer) As Integer
            Dim res As Integer = DB.Select(FolhaCofrePrincipal.Columns.Pk_FolhaCofrePrincipal).From(FolhaCofrePrincipal.Schema) _
                    .Where(FolhaCofrePrincipal.Columns.Data).IsEqualTo(data.Date) _
                    .And(FolhaCofrePrincipal.Columns.Fk_Escola).IsEqualTo(pkEscola).ExecuteScalar(Of Integer)

            Return res
        End Function

        ''' <summary>
        ''' Loads the movement type by its primary key and returns its Descricao column.
        ''' </summary>
        Public Function Get_DescricaoMovimento(ByVal pk As Integer) As String
            Dim res As New TipoMovimentoFolhaCofre(pk)
            Return res.Descricao
        End Function

        ''' <summary>
        ''' Returns the Tipo column of the type, not Descricao. Save_FolhaCofreLevantamento uses
        ''' this one as its line description, while the other save methods use
        ''' Get_DescricaoMovimento.
        ''' </summary>
        Public Function Get_TipoMovimento(ByVal pk As Integer) As String
            Dim res As New TipoMovimentoFolhaCofre(pk)
            Return res.Tipo
        End Function

        ''' <summary>
        ''' Loads the type by its CodigoInternoTipoMovimento column instead of its primary key,
        ''' which turns an internal code into the key stored on lines.
        ''' </summary>
        Public Function Get_PkTipoMovimentoPorCodigoInterno(ByVal id As Integer) As Integer
            Dim res As New TipoMovimentoFolhaCofre(TipoMovimentoFolhaCofre.Columns.CodigoInternoTipoMovimento, id)
            Return res.Pk_TipoMovimentoFolhaCofre
        End Function


        ''' <summary>
        ''' Reserves a document number. With ndoc=0 it takes the year's highest number up to this
        ''' date plus one and shifts every later number up to free it. Otherwise it treats ndoc as
        ''' the line to insert after. Type 1 needs two consecutive slots because
        ''' Save_FolhaCofreEntrada writes a paired bank line at ndoc+1. Example: numbers 1–5 up to
        ''' the date and 6–8 later give 6, and 6–8 become 7–9; for type 1 they then become 8–10,
        ''' freeing 6 and 7.
        ''' </summary>
        Private Function Get_NumDoc(ByVal data As Date, ByVal pkEscola As Integer, ByVal ndoc As Integer, ByVal pkTipoMovimento As Integer, ByVal UsaInovarContabilidade As Boolean, ByVal LogUtilizador As String) As Integer
            If ndoc = 0 Then

                ndoc = Get_AvailableNDocToSaveOnAndReleaseIt(data, pkEscola, LogUtilizador)

                ' The second shift starts at ndoc+1, so only lines after the newly freed slot
                ' move, opening one more slot directly behind it.
                If pkTipoMovimento = 1 Then
                    Set_NDocFowardReleasing(ndoc + 1, 1, pkEscola, data.Year, LogUtilizador)
                End If

                ' From 2016 on, when the accounting program is in use, the accounting side's last
                ' sheet number for the day replaces ndoc if it is higher. No further renumbering
                ' is done for that replacement.
                If data.Year >= 2016 AndAlso UsaInovarContabilidade Then
                    Dim srvContab As New ComunicacaoContabilidadeService
                    Dim ult As Integer = srvContab.GetUltimoNumeroDocumentoFolhaCofreContab(data.Date)
                    If ult > ndoc Then
                        ndoc = ult
                    End If
                End If

                Return ndoc
            Else
                If ndoc <> 1 Then
                    ndoc = ndoc + 1
                End If

                Set_NDocFowardReleasing(ndoc, If(pkTipoMovimento = 1, 2, 1), pkEscola, data.Year, LogUtilizador)
                Return ndoc
            End If
        End Function

        ''' <summary>
        ''' Records a cash entry. It saves a receipts-debit line for valor and a FolhaCofreEntrada
        ''' row linked to it. For type key 1 it also saves a bank-credit line for the same value,
        ''' numbered ndoc+1 and made a child of the first line, so that Del_Movimento on either line
        ''' removes both.
        ''' </summary>
        Public Sub Save_FolhaCofreEntrada(ByVal fkSector As Integer, ByVal nProp As Integer, ByVal valor As Double, ByVal data As Date, ByVal pkEscola As Integer, ByVal ndoc As Integer, ByVal lobs As List(Of String), ByVal codigointerno As Integer, ByVal UsaProgramaContabilidade As Boolean, ByVal UtilizadorLOG As String)
            Dim fkFolha As Integer = Get_PKFolhaCofrePrincipal(data, pkEscola)
            Dim obsString As String = ""
            Dim pkTipoMovimento As Integer = Get_PkTipoMovimentoPorCodigoInterno(codigointerno)

            ' The observation text is picked by internal code: 2 reads lobs(0), 12 reads lobs(1)
            ' and 13 reads lobs(2). Any other code leaves it empty. lobs must hold the index used,
            ' or an out-of-range exception is raised before anything is saved.
            Select Case codigointerno
                Case 2
                    obsString = lobs(0)
                Case 12
                    obsString = lobs(1)
                Case 13
                    obsString = lobs(2)
            End Select

            ' Numbering has to happen before the line is saved, because Get_NumDoc renumbers
            ' existing lines and the new line must take the freed slot rather than be shifted
            ' itself.
            ndoc = Get_NumDoc(data, pkEscola, ndoc, pkTipoMovimento, UsaProgramaContabilidade, UtilizadorLOG)

            Dim desc As String = Get_DescricaoMovimento(pkTipoMovimento)

            Dim mov As New FolhaCofreMovimento() With {
                .DescricaoMovimento = desc,
                .Fk_FolhaCofreMovimento = 0,
                .Fk_FolhaCofrePrincipal = fkFolha,
                .Fk_Sector = fkSector,
                .Fk_TipoMovimentoFolhaCofre = pkTipoMovimento,
                .MovimentoBancarioDebito = 0,
                .MovimentoBancarioCredito = 0,
                .NumDoc = ndoc,
                .ReceitasDespesasCredito = 0,
                .ReceitasDespesasDebito = valor,
                .Observacoes = obsString
            }
            ' The line is saved first because the entry row below needs its generated primary key.
            mov.Save(UtilizadorLOG)

            Dim entrada As New FolhaCofreEntrada With {
                .Fk_FolhaCofreMovimento = mov.Pk_FolhaCofreMovimento,
                .Fk_Sector = fkSector,
                .Fk_TipoMovimentoFolhaCofre = pkTipoMovimento,
                .NProp = nProp,
                .Valor = valor
            }
            entrada.Save(UtilizadorLOG)

            ' The key is kept before mov is reused, because the paired line needs it as its parent
            ' key.
            Dim fkMov As Integer = mov.Pk_FolhaCofreMovimento

            If pkTipoMovimento = 1 Then
                ' The paired line takes ndoc+1, the second slot Get_NumDoc freed for type 1.
                mov = New FolhaCofreMovimento() With {
                .DescricaoMovimento = desc,
                .Fk_FolhaCofreMovimento = fkMov,
                .Fk_FolhaCofrePrincipal = fkFolha,
                .Fk_Sector = fkSector,
                .Fk_TipoMovimentoFolhaCofre = pkTipoMovimento,
                .MovimentoBancarioDebito = 0,
                .MovimentoBancarioCredito = valor,
                .NumDoc = ndoc + 1,
                .ReceitasDespesasCredito = 0,
                .ReceitasDespesasDebito = 0
            }
                mov.Save(UtilizadorLOG)
            End If
        End Sub

        ''' <summary>
        ''' Saves a deposit as a single bank-credit line with no sector and returns its key.
        ''' Observacoes is appended straight after the type description with no separator, so the
        ''' caller must supply any leading space.
        ''' </summary>
        Public Function Save_FolhaCofreDeposito(ByVal pkTipo As Integer, ByVal valor As Double, ByVal data As Date, ByVal pkEscola As Integer, ByVal ndoc As Integer, ByVal Observacoes As String, ByVal UtilizadorLOG As String, ByVal TemContabilidade As Boolean) As Integer
            Dim fkFolha As Integer = Get_PKFolhaCofrePrincipal(data, pkEscola)
            Dim desc As String = Get_DescricaoMovimento(pkTipo)
            ndoc = Get_NumDoc(data, pkEscola, ndoc, pkTipo, TemContabilidade, UtilizadorLOG)

            Dim mov As New FolhaCofreMovimento() With {
                .DescricaoMovimento = desc & Observacoes,
                .Fk_FolhaCofreMovimento = 0,
                .Fk_FolhaCofrePrincipal = fkFolha,
                .Fk_Sector = 0,
                .Fk_TipoMovimentoFolhaCofre = pkTipo,
                .MovimentoBancarioDebito = 0,
                .MovimentoBancarioCredito = valor,
                .NumDoc = ndoc,
                .ReceitasDespesasCredito = 0,
                .ReceitasDespesasDebito = 0
            }
            mov.Save(UtilizadorLOG)
            Return mov.Pk_FolhaCofreMovimento
        End Function

        ''' <summary>
        ''' Saves a withdrawal as a single bank-debit line with no sector and returns its key. Its
        ''' description comes from the type's Tipo column rather than Descricao.
        ''' </summary>
        Public Function Save_FolhaCofreLevantamento(ByVal pkTipo As Integer, ByVal nCheque As String, ByVal valor As Double, ByVal data As Date, ByVal pkEscola As Integer, ByVal ndoc As Integer, ByVal UsaProgramaContabilidade As Boolean, ByVal UtilizadorLOG As String) As Integer
            Dim fkFolha As Integer = Get_PKFolhaCofrePrincipal(data, pkEscola)
            Dim desc As String = Get_TipoMovimento(pkTipo)
            ndoc = Get_NumDoc(data, pkEscola, ndoc, pkTipo, UsaProgramaContabilidade, UtilizadorLOG)

            Dim mov As New FolhaCofreMovimento()
            ' Only type key 10 gets the cheque number in its description; other types ignore
            ' nCheque.
            If pkTipo = 10 Then
                desc = desc & " (cheque nº " & nCheque & ")"
            End If
            mov.DescricaoMovimento = desc
            mov.Fk_FolhaCofreMovimento = 0
            mov.Fk_FolhaCofrePrincipal = fkFolha
            mov.Fk_Sector = 0
            mov.Fk_TipoMovimentoFolhaCofre = pkTipo
            mov.MovimentoBancarioDebito = valor
            mov.MovimentoBancarioCredito = 0
            mov.NumDoc = ndoc
            mov.ReceitasDespesasCredito = 0
            mov.ReceitasDespesasDebito = 0
            mov.Save(UtilizadorLOG)
            Return mov.Pk_FolhaCofreMovimento

        End Function

        ''' <summary>
        ''' Pays a batch of encargos. Types 8 and 9 first save a header line whose bank debit is the
        ''' sum of all payments; each payment then becomes a receipts-credit detail line numbered
        ''' after it. Type 7 has no header, so the first detail line becomes the parent of the rest.
        ''' Each encargo is marked paid with the date, payment form and detail line, and one DTO per
        ''' payment is returned in input order.
        ''' </summary>
        Public Function Save_FolhaCofrePagamentos(ByVal pkTipo As Integer, ByVal nCheque As String, ByVal dPagamentos As List(Of DTOFolhaCofrePagamentoEncargo), ByVal data As Date, ByVal pkEscola As Integer, ByVal ndoc As Integer, ByVal DescricaoTransferencia As String, ByVal UsaProgramaContabilidade As Boolean, ByVal UtilizadorLOG As String) As List(Of DTOEncargo)

            Dim fkFolha As Integer = Get_PKFolhaCofrePrincipal(data, pkEscola)
            Dim desc As String = Get_DescricaoMovimento(pkTipo)
            Dim fkTipoPG As Integer = 0 'pode ser nulo se for pagamento a fornecedor
            ndoc = Get_NumDoc(data, pkEscola, ndoc, pkTipo, UsaProgramaContabilidade, UtilizadorLOG)

            ' The payment form stored on each encargo follows the type: 7 gives 1, 8 gives 2 and 9
            ' gives 3 (cheque). Any other type leaves 0, the value Set_EncargoPorPagar uses for
            ' "unpaid".
            Select Case pkTipo
                Case 7
                    fkTipoPG = 1
                Case 8
                    fkTipoPG = 2
                    If Trim(DescricaoTransferencia) <> "" Then
                        desc = desc & " " & DescricaoTransferencia
                    End If
                Case 9
                    fkTipoPG = 3 'Cheque
                    desc = desc & " Nº " & nCheque
            End Select


            Dim fkFolhaMov As Integer = 0
            ' Example for type 8 with payments of 40 and 60: the header takes number n with bank
            ' debit 100, and the details take n+1 and n+2 for 40 and 60.
            If pkTipo <> 7 Then
                Dim mov As New FolhaCofreMovimento()
                mov.DescricaoMovimento = desc
                mov.Fk_FolhaCofreMovimento = 0
                mov.Fk_FolhaCofrePrincipal = fkFolha
                mov.Fk_Sector = 0
                mov.Fk_TipoMovimentoFolhaCofre = pkTipo
                mov.MovimentoBancarioDebito = dPagamentos.Sum(Function(x) x.Valor)
                mov.MovimentoBancarioCredito = 0
                mov.NumDoc = ndoc
                mov.ReceitasDespesasCredito = 0
                mov.ReceitasDespesasDebito = 0
                mov.Save(UtilizadorLOG)
                fkFolhaMov = mov.Pk_FolhaCofreMovimento
                ' The header uses the slot Get_NumDoc freed, so the details start right after it.
                ndoc = ndoc + 1
            End If

            Dim listEncargos As New List(Of DTOEncargo)
            For Each p As DTOFolhaCofrePagamentoEncargo In dPagamentos

                ' Existing numbers from ndoc onwards are shifted by one, giving this line its own
                ' slot at ndoc, right after the header or the previous line.
                Set_NDocFowardReleasing(ndoc, If(pkTipo = 1, 2, 1), pkEscola, data.Year, UtilizadorLOG)
                ' Each detail line is a receipts credit for one payment under that payment's
                ' sector, grouped under the header line. For type 7 they are grouped under the
                ' first detail line.
                Dim mov2 As New FolhaCofreMovimento()
                mov2.DescricaoMovimento = p.Descricao
                mov2.Fk_FolhaCofreMovimento = fkFolhaMov
                mov2.Fk_FolhaCofrePrincipal = fkFolha
                mov2.Fk_Sector = p.FK_Sector
                mov2.Fk_TipoMovimentoFolhaCofre = pkTipo
                mov2.MovimentoBancarioDebito = 0
                mov2.MovimentoBancarioCredito = 0
                mov2.NumDoc = ndoc
                mov2.ReceitasDespesasCredito = p.Valor
                mov2.ReceitasDespesasDebito = 0
                mov2.Save(UtilizadorLOG)
                ' For type 7, the first detail line keeps parent 0 and becomes the group's parent,
                ' so later details and Del_Movimento can find the whole batch through it.
                If fkFolhaMov = 0 Then
                    fkFolhaMov = mov2.Pk_FolhaCofreMovimento
                End If
                ' The encargo is loaded by its primary key, so PK_Encargo in each payment must
                ' point to an existing record.
                Dim encarg As New Encargo(p.PK_Encargo)
                encarg.DataPagamento = data.Date
                encarg.Fk_FormaPagamento = fkTipoPG
                encarg.Fk_FolhaCofreMovimento = mov2.Pk_FolhaCofreMovimento
                encarg.Save(UtilizadorLOG)
                ' The payment date is passed as dd-mm-yyyy text, which
                ' CheckDataPagamentoSeguroEscolar converts back to a date.
                CheckDataPagamentoSeguroEscolar(encarg.NumeroRDF, data.To_ddmmyyyy_ZeroPadded, encarg.Fk_Setor, encarg.AnoEconomico, True, UtilizadorLOG)
                ndoc = ndoc + 1
                ' Only the fields taken from the saved encargo are filled; the rest of the DTO
                ' gets zeros and empty strings.
                Dim enc As New DTOEncargo(encarg.Pk_Encargo, 0, "", 0, "", "", "", 0, "", encarg.ValorTotalSemIva, encarg.ValorTotalIva, encarg.ValorTotalComIva, encarg.Fk_FolhaCofreMovimento, 0, "", "", encarg.Fk_FormaPagamento, encarg.DataPagamento.To_ddmmyyyy_ZeroPadded, "", encarg.Fk_Setor, "", 0, "", New List(Of DTODocumentosEncargo), encarg.Fk_ClEconomica, encarg.ClEconomica, encarg.Ff, encarg.Atividade, encarg.NumAutorizacao, "", "", encarg.Fk_RubricaColuna6, encarg.ExtraOrcamental, encarg.Fk_Folio, encarg.Fk_EncargoEstornado, encarg.NumExtraO, encarg.ValorTotalSemIvaInicial, encarg.ValorTotalIvaInicial, encarg.ValorTotalComIvaInicial)
                listEncargos.Add(enc)
            Next
            Return listEncargos
        End Function

        ''' <summary>
        ''' Applies only to sectors whose GrupoSector is "S"; for any other sector it returns at
        ''' once. With ColocarData it stamps DataPagamento on every matching invoice that has none;
        ''' otherwise it clears the date on matching invoices that have one. Invoices match on the
        ''' general document number and on the year of their requisition's date.
        ''' </summary>
        Private Sub CheckDataPagamentoSeguroEscolar(ByVal NumeroRDF As Integer, ByVal DataPagamento As String, ByVal IDSetor As Integer, ByVal AnoEconomico As Integer, ByVal ColocarData As Boolean, ByVal UtilizadorLOG As String)
            Dim ISector As New Sector(IDSetor)
            If Not ISector.GrupoSector = "S" Then
                Exit Sub
            End If

            Dim srv As New UtilService
            If ColocarData Then

                Dim Query As String = "SELECT " & FacturaDeRequisicaoPorSinistro.Columns.Pk_FacturaDeRequisicaoPorSinistro & " AS IdFactura " & _
                    "FROM " & Tables.FacturaDeRequisicaoPorSinistro & " JOIN " & Tables.RequisicaoPorSinistro & " " & _
                    "ON " & FacturaDeRequisicaoPorSinistro.Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro & " = " & RequisicaoPorSinistro.Columns.Pk_RequisicaoPorSinistro & " " & _
                    "WHERE (YEAR(" & RequisicaoPorSinistro.Columns.Data & ") = @AnoEconomico) AND " & _
                    "(" & FacturaDeRequisicaoPorSinistro.Columns.DataPagamento & " IS NULL) AND " & _
                    "(" & FacturaDeRequisicaoPorSinistro.Columns.NumeroDocumentoGeral & " = @NumeroRDF) "
                Dim Table As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, Query, _
                                        SQL.Parameter(Of Integer)("AnoEconomico", AnoEconomico), SQL.Parameter(Of Integer)("NumeroRDF", NumeroRDF))
                ' When no invoice matches, there is nothing to update.
                If Table.Rows.Count = 0 Then
                    Exit Sub
                End If
                Dim IDFactura As Integer

                For Each Reg As DataRow In Table.Rows
                    ' ID do Cabeçalho
                    IDFactura = DataRows.Try(Reg, "IdFactura", 0)
                    Dim CabeçalhoFactura As FacturaDeRequisicaoPorSinistro
                    ' A row whose key cannot be read falls back to 0 and is skipped.
                    If IDFactura = 0 Then
                        Continue For
                    Else
                        CabeçalhoFactura = New FacturaDeRequisicaoPorSinistro(IDFactura)
                        ' If an invoice cannot be loaded, the method leaves at once, and rows not
                        ' yet handled stay unchanged.
                        If CabeçalhoFactura.IsNew Then
                            Exit Sub
                        End If
                        ' DataPagamento is expected as dd-mm-yyyy text, as built by
                        ' Save_FolhaCofrePagamentos.
                        CabeçalhoFactura.DataPagamento = srv.CDateMinha(DataPagamento).Date
                        CabeçalhoFactura.Save(UtilizadorLOG)
                    End If
                Next

            Else

                ' In this branch the DataPagamento argument is not read, so callers may pass an
                ' empty string.
                Dim Query As String = "SELECT " & FacturaDeRequisicaoPorSinistro.Columns.Pk_FacturaDeRequisicaoPorSinistro & " AS IdFactura " & _
                            "FROM " & Tables.FacturaDeRequisicaoPorSinistro & " JOIN " & Tables.RequisicaoPorSinistro & " " & _
                            "ON " & FacturaDeRequisicaoPorSinistro.Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro & " = " & RequisicaoPorSinistro.Columns.Pk_RequisicaoPorSinistro & " " & _
                            "WHERE (YEAR(" & RequisicaoPorSinistro.Columns.Data & ") = @AnoEconomico ) AND " & _
                            "(NOT " & FacturaDeRequisicaoPorSinistro.Columns.DataPagamento & " IS NULL) AND " & _
                            "(" & FacturaDeRequisicaoPorSinistro.Columns.NumeroDocumentoGeral & " = @NumeroRDF ) "
                Dim Table As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, Query, _
                                    SQL.Parameter(Of Integer)("AnoEconomico", AnoEconomico), SQL.Parameter(Of Integer)("NumeroRDF", NumeroRDF))
                If Table.Rows.Count = 0 Then
                    Exit Sub
                End If
                Dim IDFactura As Integer


                For Each Reg As DataRow In Table.Rows
                    ' ID do Cabeçalho
                    IDFactura = DataRows.Try(Reg, "IdFactura", 0)
                    Dim CabeçalhoFactura As FacturaDeRequisicaoPorSinistro
                    If IDFactura = 0 Then
                        Continue For
                    Else
                        CabeçalhoFactura = New FacturaDeRequisicaoPorSinistro(IDFactura)
                        ' Se não tiver um identificador verificamos se a factura existe na BD
                        If CabeçalhoFactura.IsNew Then
                            Exit Sub
                        End If
                        ' Setting HasValue to False stores NULL, which returns the invoice to the
                        ' unpaid set selected by the other branch.
                        CabeçalhoFactura.DataPagamentoHasValue = False
                        CabeçalhoFactura.Save(UtilizadorLOG)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Computes the first free number after the date for automatic numbering. The result is the
        ''' highest NumDoc of the school's lines from 1 January of the date's year through the date,
        ''' plus one, or 1 if there are none. Set_ReleaseNDoc then frees that number: if the day
        ''' ends at 12 and the next day starts at 13, the method returns 13 and the later lines
        ''' become 14 onward.
        ''' </summary>
        Private Function Get_AvailableNDocToSaveOnAndReleaseIt(ByVal data As Date, ByVal pkEscola As Integer, ByVal LogUtilizador As String) As Integer
            ' As seguintes regras são aplicadas de acordo com o descrito em sql 13443: 
            ' •	Se não houver nada em nenhum dia entra numero 1 na primeira, nas restantes vai incrementando
            ' •	Se no dia anterior já está preenchido, usamos o maior nmero existente mais um e só libertamos números quando é para meter um movimento depois de outro
            ' •	Se o ultimo movimento for alterado por um que tenha menos linhas(por exemplo, o maior número era um depósito com 10 linhas de receita que foi convertido num depósito só com um), e se fôr adicionado um movimento a seguir, aí sim o ultimo é anulado.
            ' Vou procurar o número mais alto das folhas cofres do ano até ao dia dado. 

            Dim util As New UtilService
            Dim res As Integer = 0

            ' {0} is filled in below with the date condition. Both ends use CONVERT style 105, the
            ' dd-mm-yyyy format of the "01-01-" text start date.
            Dim sSQL As String = "SELECT MAX(" & FolhaCofreMovimento.Columns.NumDoc & ") NDoc " _
                                  & "FROM " & Tables.FolhaCofreMovimento _
                                  & " JOIN " & Tables.FolhaCofrePrincipal _
                                  & " ON " & FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal _
                                  & " = " & FolhaCofrePrincipal.Columns.Pk_FolhaCofrePrincipal _
                                  & " WHERE {0} AND " & FolhaCofrePrincipal.Columns.Fk_Escola _
                                  & " = " & pkEscola

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, String.Format(sSQL, FolhaCofrePrincipal.Columns.Data & " BETWEEN CONVERT(DATETIME, @datai,105) AND CONVERT(DATETIME, @data, 105)"),
                                        SQL.Parameter(Of String)("datai", "01-01-" & data.Year),
                                        SQL.Parameter(Of Date)("data", data.Date))
            ' MAX over no rows yields a single NULL row, so both "no rows" and NULL mean the year
            ' has no numbered line up to this date.
            If dt.Rows.Count = 0 OrElse dt.Rows(0)("NDoc") Is DBNull.Value Then
                res = 1
            Else
                ' An unreadable value falls back to 0, which also gives 1.
                res = util.TryGetValue(Of Integer)(dt.Rows(0)("NDoc"), 0) + 1
            End If

            ' The number is freed before it is returned, so the caller's line can take it without
            ' colliding with later lines.
            Set_ReleaseNDoc(res, pkEscola, data.Year, LogUtilizador)

            Return res
        End Function

        ''' <summary>
        ''' Checks whether a manual ndoc keeps numbers in date order. 0 always passes because it
        ''' asks for automatic numbering. ndoc+1 is tested because Get_NumDoc places the new line
        ''' after ndoc, and it must lie between the previous day's highest and the next day's lowest
        ''' number. Example: previous day ends at 10 and next day starts at 20; ndoc 9 gives 10 and
        ''' passes, ndoc 20 gives 21 and fails.
        ''' </summary>
        Public Function Get_IfIsValidNDoc(ByVal ndoc As Integer, ByVal data As Date, ByVal pkEscola As Integer) As Boolean
            If ndoc = 0 Then
                Return True
            End If

            ' Both neighbours are exact calendar days, not the nearest day that has a sheet.
            Dim minantes As Integer = Get_MinOrMaxNDocDay(data - New TimeSpan(1, 0, 0, 0), pkEscola, False)
            Dim minpos As Integer = Get_MinOrMaxNDocDay(data.AddDays(1), pkEscola, True)

            ' When a neighbour day has no lines, this day's own lowest or highest number stands
            ' in. Example: neighbours empty and today numbered 11–15 means ndoc 10 to 14 pass.
            If minantes = 0 Then
                minantes = Get_MinOrMaxNDocDay(data, pkEscola, True)
            End If

            If minpos = 0 Then
                minpos = Get_MinOrMaxNDocDay(data, pkEscola, False)
            End If

            ndoc += 1
            Return ndoc >= minantes AndAlso ndoc <= minpos
        End Function

        ''' <summary>
        ''' Returns the lowest or highest NumDoc among the school's lines on one day. The date
        ''' comparison is built by UtilService.SQLDateEqual.
        ''' </summary>
        Private Function Get_MinOrMaxNDocDay(ByVal data As Date, ByVal pkEscola As Integer, ByVal min As Boolean) As Integer
            ''A ideia é verificar se a ordem pretendida se mantém. 
            Dim util As New UtilService
            Dim minOrMax As String = If(min, "MIN", "MAX")
            Dim sSQL As String = "SELECT " & minOrMax & "(" & FolhaCofreMovimento.Columns.NumDoc & ") NDoc " _
                                  & "FROM " & Tables.FolhaCofreMovimento _
                                  & " JOIN " & Tables.FolhaCofrePrincipal _
                                  & " ON " & FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal _
                                  & " = " & FolhaCofrePrincipal.Columns.Pk_FolhaCofrePrincipal _
                                  & " WHERE " & util.SQLDateEqual(FolhaCofrePrincipal.Columns.Data, "@dia") & "  AND " & FolhaCofrePrincipal.Columns.Fk_Escola & " = @pkEscola "
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                                        SQL.Parameter(Of Integer)("pkEscola", pkEscola),
                                        SQL.Parameter(Of Date)("dia", data.Date))

            ' An aggregate with no matching lines still returns one row holding NULL; that case is
            ' handled by the 0 default below.
            If dt.Rows.Count = 0 Then
                Return 0
            End If

            Return util.TryGetValue(Of Integer)(dt.Rows(0)("NDoc"), 0)

        End Function

        ''' <summary>
        ''' Shifts every number from ndoc onward up by one, so ndoc itself becomes free.
        ''' </summary>
        Private Sub Set_ReleaseNDoc(ByVal ndoc As Integer, ByVal pkEscola As Integer, ByVal anoEconomico As Integer, ByVal UtilizadorLOG As String)
            Set_NDocFowardReleasing(ndoc, 1, pkEscola, anoEconomico, UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Renumbers every line of the school in the given year numbered ndoc or higher into one
        ''' unbroken run starting at ndoc+increment, keeping their order. Lines with a NULL number
        ''' fail the comparison and are left alone. Gaps close and duplicates separate: with ndoc 5,
        ''' numbers 5, 7, 9 become 6, 7, 8 for increment 1, or 5, 6, 7 for increment 0.
        ''' </summary>
        Private Sub Set_NDocFowardReleasing(ByVal ndoc As Integer, ByVal increment As Integer, ByVal pkEscola As Integer, ByVal anoEconomico As Integer, ByVal UtilizadorLOG As String)
            ' Incrementa a partir de um carater e para tras até ao fim
            ' Apesar de nao ser fail safe, isto é mais seguro porque:
            '   1 nem todos os movimentos estão com os ndoc atribuidos
            '   2 alguns devem ficar com null o numdoc

            If increment < 0 Then
                '' só incremento positivos.. quem se decrementou deve dar um aumento de +1! 
                Return
            End If

            ' Each line joins exactly one header, and DISTINCT on the key keeps one row per line.
            ' The year is taken from the header date, not from a stored economic-year value.
            Dim sSQL As String = DB.Select("DISTINCT " & FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento & " Pk_FolhaCofreMovimento",
                FolhaCofreMovimento.Columns.NumDoc) _
                .From(FolhaCofreMovimento.Schema) _
                .InnerJoin(FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn, FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn) _
                .BuildSqlStatement _
                                & " WHERE " & FolhaCofrePrincipal.Columns.Fk_Escola & " = @pkEscola " _
                                & " AND " & FolhaCofreMovimento.Columns.NumDoc & " >= @ndoc " _
                                & " AND YEAR(" & FolhaCofrePrincipal.Columns.Data & ") = @anoEconomico " _
                                & " ORDER BY " & FolhaCofreMovimento.Columns.NumDoc
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                                        SQL.Parameter("pkEscola", pkEscola),
                                        SQL.Parameter("ndoc", ndoc),
                                        SQL.Parameter("anoEconomico", anoEconomico))

            ' ndoc is advanced by the increment once, then by one per line. All changed lines are
            ' written together in one BatchSave.
            Dim collection As New FolhaCofreMovimentoCollection
            ndoc = ndoc + increment
            For Each r As DataRow In dt.Rows
                Dim mov As New FolhaCofreMovimento(r("Pk_FolhaCofreMovimento"))
                mov.NumDoc = ndoc
                collection.Add(mov)
                ndoc = ndoc + 1
            Next
            collection.BatchSave(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Deletes only the header row with this key.
        ''' </summary>
        Public Sub Del_FolhaCofre(ByVal pk As Integer)
            FolhaCofrePrincipal.Delete(pk)
        End Sub

        ''' <summary>
        ''' Deletes a line together with its group. If the line is a detail, its parent and all of
        ''' the parent's details go first; then the line itself goes with its own details. Encargos
        ''' are unmarked, FolhaCofreEntrada and bank-reconciliation rows are removed, and every
        ''' deleted line is logged. The line and its header are loaded at the start because the
        ''' numbering step and the empty-header check need the header's date, school and key after
        ''' the delete.
        ''' </summary>
        Public Sub Del_Movimento(ByVal pk As Integer, ByVal anoeconomico As Integer, ByVal user As String)
            If pk = 0 Then
                Return
            End If

            Dim mov As New FolhaCofreMovimento(pk)
            Dim fol As New FolhaCofrePrincipal(mov.Fk_FolhaCofrePrincipal)

            ' The detail-line case: the whole group under the parent is dismantled.
            If mov.Fk_FolhaCofreMovimento > 0 Then
                Dim CollectionMov As FolhaCofreMovimentoCollection = _
                    New FolhaCofreMovimentoCollection() _
                    .Where(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, mov.Fk_FolhaCofreMovimento) _
                    .Load()

                ' The loaded details include this line, so its encargo is unmarked here as well.
                For Each _mov As FolhaCofreMovimento In CollectionMov
                    Set_EncargoPorPagar(_mov.Pk_FolhaCofreMovimento, False, user)
                Next
                Set_EncargoPorPagar(mov.Fk_FolhaCofreMovimento, False, user)
                FolhaCofreEntrada.Delete(FolhaCofreEntrada.Columns.Fk_FolhaCofreMovimento, mov.Fk_FolhaCofreMovimento)
                ReconciliacaoBancariaMovimento.Delete(ReconciliacaoBancariaMovimento.Columns.Fk_FolhaCofreMovimento, mov.Fk_FolhaCofreMovimento)

                ' The parent is reloaded to log it, and logged only if it still exists.
                Dim Log As New FolhaCofreMovimento(mov.Fk_FolhaCofreMovimento)
                If Not Log.IsNew Then
                    GeraLog(Log, anoeconomico, user)
                End If
                FolhaCofreMovimento.Delete(mov.Fk_FolhaCofreMovimento)

                For Each _mov As FolhaCofreMovimento In CollectionMov
                    GeraLog(_mov, anoeconomico, user)
                Next
                FolhaCofreMovimento.Delete(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, mov.Fk_FolhaCofreMovimento)

            End If

            ' Passing True also unmarks the encargos of every line whose parent is pk, which
            ' covers a header deleted on its own.
            Set_EncargoPorPagar(pk, True, user)

            FolhaCofreEntrada.Delete(FolhaCofreEntrada.Columns.Fk_FolhaCofreMovimento, pk)
            ReconciliacaoBancariaMovimento.Delete(ReconciliacaoBancariaMovimento.Columns.Fk_FolhaCofreMovimento, pk)
            For Each _mov As FolhaCofreMovimento In New FolhaCofreMovimentoCollection().Where(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, pk).Load()
                GeraLog(_mov, anoeconomico, user)
            Next
            FolhaCofreMovimento.Delete(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, pk)
            FolhaCofreMovimento.Delete(pk)

            ' Numbering is closed from the previous calendar day's highest number. Example: the
            ' previous day ends at 10 and today had 11, 12, 13; deleting 11 turns 12 and 13 into
            ' 11 and 12.
            Dim ant As Integer = Get_MinOrMaxNDocDay(fol.Data - New TimeSpan(1, 0, 0, 0), fol.Fk_Escola, False)
            Dim inc As Integer
            '' Aumentar ou retirar permite dar um numero ao movimento anterior se ele entrar depois de outro em tempos contrários.
            '' não dá problemas de sair uma reabertura do dia seguinte, pois neste caso o último movimento do dia anterior vai a ANT, e não é reduzido
            If ant = 0 Then
                ' The previous day has no lines, so the whole year's numbered lines are renumbered
                ' from 1.
                inc = 1
                '' Isto porque ainda não tinha sido criado nenhum 
            Else
                inc = 0
                ''Isto signifca que o anterior já estava criado 
            End If
            ' With increment 0, the previous day's last line keeps its number and everything after
            ' it closes up.
            Set_NDocFowardReleasing(ant, inc, fol.Fk_Escola, fol.Data.Year, user)

            ' Runs last, after every line of the group is gone, so the header is dropped only when
            ' no line remains on it.
            CheckFolhaCofrePrincipalSemRegistos(mov.Fk_FolhaCofrePrincipal)
        End Sub

        ''' <summary>
        ''' Writes a deletion log entry with the line's key, number, date, sector and description.
        ''' The value shown is the largest of the four amount columns.
        ''' </summary>
        Public Sub GeraLog(ByVal t As FolhaCofreMovimento, ByVal anoeconomico As Integer, ByVal user As String)
            Dim SAvailableNDoc As Double = {t.MovimentoBancarioCredito, t.MovimentoBancarioDebito, t.ReceitasDespesasCredito, t.ReceitasDespesasDebito}.Max

            Dim _LogsService4 As New LogsService
            _LogsService4.SaveLog("CONTABILIDADE APAGAR MOVIMENTO FOLHA COFRE", t.Pk_FolhaCofreMovimento, "Movimento Folha Cofre com ID " & t.Pk_FolhaCofreMovimento & ", Nº Doc. " & t.NumDoc & ", data de " &
                                    t.DataMovimento & ", Setor (ID) " & t.Fk_Sector & ", Descricao " & t.DescricaoMovimento & " e valor " & SAvailableNDoc & "€.", "Movimento Folha Cofre Apagado", anoeconomico, "0", user)
        End Sub

        ''' <summary>
        ''' Loads any one line that belongs to the header. IsNew means none was found, and the
        ''' header is deleted.
        ''' </summary>
        Public Sub CheckFolhaCofrePrincipalSemRegistos(ByVal PKFolhaP As Integer)
            Dim t As New FolhaCofreMovimento(FolhaCofreMovimento.Columns.Fk_FolhaCofrePrincipal, PKFolhaP)
            If t.IsNew Then
                FolhaCofrePrincipal.Delete(PKFolhaP)
            End If
        End Sub

        ''' <summary>
        ''' Returns encargos to unpaid. The set covers the one linked to the given line, plus, when
        ''' RegistoPrincipalFolhaCofre is True, those linked to each of its details. For each one
        ''' found it clears the payment date, payment form and line link, mirrors this on the
        ''' accounting-side M_Encargo, and clears the matching insurance invoice dates.
        ''' </summary>
        Public Sub Set_EncargoPorPagar(ByVal pkFolhaCofre As Integer, ByVal RegistoPrincipalFolhaCofre As Boolean, ByVal UtilizadorLOG As String)
            Dim listPk As New List(Of Integer)
            listPk.Add(pkFolhaCofre)
            If RegistoPrincipalFolhaCofre Then
                Dim CollectionMov As FolhaCofreMovimentoCollection = _
                   New FolhaCofreMovimentoCollection() _
                   .Where(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento, pkFolhaCofre) _
                   .Load()

                For Each _mov As FolhaCofreMovimento In CollectionMov
                    listPk.Add(_mov.Pk_FolhaCofreMovimento)
                Next
            End If


            For i As Integer = 0 To listPk.Count - 1
                ' One encargo is loaded per line. Lines with no linked encargo are skipped.
                Dim enc As New Encargo(Encargo.Columns.Fk_FolhaCofreMovimento, listPk(i))
                If enc.IsNew Then
                    Continue For
                End If

                enc.DataPagamentoHasValue = False
                enc.Fk_FormaPagamento = 0
                '' 0 - Encargo por pagar 
                enc.Fk_FolhaCofreMovimento = 0
                enc.Save(UtilizadorLOG)

                '' Contabilidade 
                Try
                    ' Errors from the accounting database are caught and ignored, so the SASE
                    ' encargo stays unpaid and the loop goes on.
                    Dim _encontabilidade As New ContabilidadeDAL.DALContab.M_Encargo(ContabilidadeDAL.DALContab.M_Encargo.Columns.FK_EncargoSASE, enc.Pk_Encargo)
                    If _encontabilidade.IsNew = False Then
                        _encontabilidade.FK_FolhaCofre = 0
                        _encontabilidade.DataPagamentoHasValue = False
                        _encontabilidade.FK_TipoPagamento = 0
                        _encontabilidade.Save(UtilizadorLOG)
                    End If
                Catch ex As Exception

                End Try

                ' In clearing mode the date text is not used, so an empty string is passed.
                CheckDataPagamentoSeguroEscolar(enc.NumeroRDF, "", enc.Fk_Setor, enc.AnoEconomico, False, UtilizadorLOG)
            Next
        End Sub
        ''' <summary>
        ''' Returns the sectors, keyed by id, that have unpaid encargos, meaning those with no folha
        ''' cofre line. With ndoc 0 only encargos with an RDF number count; with ndoc above 0 only
        ''' those with exactly that RDF number count. Repeated sectors collapse into one key.
        ''' </summary>
        Public Function Get_SectoresDocsPorPagar(ByVal anoEconomico As Integer, ByVal pkEscola As Integer, ByVal ndoc As Integer) As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)
            ''Todos os encargos por pagar 

            Dim srvEnc = New EncargosService()
            Dim tEncargos As List(Of DTOEncargo) = srvEnc.GetEncargo(pkEscola, anoEconomico, True)

            For Each pc As DTOEncargo In tEncargos.Where(Function(x) x.FK_FolhaCofreMovimento = 0)
                If ndoc = 0 AndAlso pc.Numero_RDF = 0 Then
                    Continue For
                End If
                If ndoc > 0 AndAlso pc.Numero_RDF <> ndoc Then
                    Continue For
                End If
                res.Item(pc.FK_Setor) = pc.Setor
            Next

            Return res

        End Function

        ''' <summary>
        ''' Returns the suppliers that have unpaid, non-zero, RDF-numbered encargos in one sector
        ''' group. Encargos are scanned in supplier-name order and the first name seen for each
        ''' supplier id is kept. NumeroRDF 0 means any RDF number.
        ''' </summary>
        Public Function Get_FornecedoresSectorDocsPorPagar(ByVal GrupoSetor As String, ByVal anoEconomico As Integer, ByVal pkEscola As Integer, ByVal NumeroRDF As Integer) As Dictionary(Of Integer, String)
            Dim srvEnc = New EncargosService()
            Dim srv As New SetoresService
            Dim res As New Dictionary(Of Integer, String)

            Dim ListaIdSetor As List(Of Integer) = srv.GetIDSectoresPeloGrupo(GrupoSetor)

            ''Todos os encargos por pagar 
            Dim tEncargos As List(Of DTOEncargo) = srvEnc.GetEncargo(pkEscola, anoEconomico, True)

            For Each pc As DTOEncargo In tEncargos.Where(Function(x) x.FK_FolhaCofreMovimento = 0 AndAlso x.Numero_RDF > 0).OrderBy(Function(x) x.Nome_Fornecedor)
                If pc.Valor_TotalComIva = 0 Then
                    Continue For
                End If
                If NumeroRDF <> 0 And Not pc.Numero_RDF = NumeroRDF Then
                    Continue For
                End If

                If Not ListaIdSetor.Contains(pc.FK_Setor) Then
                    Continue For
                End If

                If res.ContainsKey(pc.FK_Fornecedor) Then
                    Continue For
                End If

                res.Item(pc.FK_Fornecedor) = pc.Nome_Fornecedor
            Next

            Return res

        End Function


        ''' <summary>
        ''' Returns a supplier's unpaid, non-zero, RDF-numbered encargos in the given sector group.
        ''' A payment-date text shorter than five characters counts as no date.
        ''' </summary>
        Public Function Get_Pagamentos(ByVal GrupoSetor As String, ByVal pkFornecedor As Integer, ByVal anoEconomico As Integer, ByVal pkEscola As Integer) As List(Of DTOEncargo)
            Dim res As New List(Of DTOEncargo)
            Dim srvEnc = New EncargosService()
            Dim srv As New SetoresService

            Dim tEncargos As List(Of DTOEncargo) = srvEnc.GetEncargo(pkEscola, anoEconomico, True)
            Dim ListaIdSetor As List(Of Integer) = srv.GetIDSectoresPeloGrupo(GrupoSetor)
            Dim EncargoRDF As Boolean = False
            Dim objFornecedor As New InovarDal.DALIDENT.Fornecedor(pkFornecedor)
            ' For a supplier of type "A", encargos are matched by supplier name rather than id, so
            ' they are collected from every supplier record with that name. When the supplier
            ' cannot be loaded, matching stays on the id.
            If Not objFornecedor.IsNew Then
                EncargoRDF = If(objFornecedor.TipoFornecedor = "A", True, False)
            End If

            ''Todos os encargos por pagar 
            If EncargoRDF Then
                For Each pc As DTOEncargo In tEncargos.Where(Function(x) x.FK_FolhaCofreMovimento = 0 AndAlso x.Data_Pagamento.Length < 5 AndAlso x.Nome_Fornecedor = objFornecedor.Nome AndAlso x.Numero_RDF > 0)
                    If pc.Valor_TotalComIva = 0 Then
                        Continue For
                    End If
                    If Not ListaIdSetor.Contains(pc.FK_Setor) Then
                        Continue For
                    End If
                    res.Add(pc)
                Next

            Else
                For Each pc As DTOEncargo In tEncargos.Where(Function(x) x.FK_FolhaCofreMovimento = 0 AndAlso x.Data_Pagamento.Length < 5 AndAlso x.FK_Fornecedor = pkFornecedor AndAlso x.Numero_RDF > 0)
                    If pc.Valor_TotalComIva = 0 Then
                        Continue For
                    End If
                    If Not ListaIdSetor.Contains(pc.FK_Setor) Then
                        Continue For
                    End If
                    res.Add(pc)
                Next


            End If
            Return res

        End Function


        ''' <summary>
        ''' Returns lines of the listed internal type codes, with header dates in the range, for the
        ''' listed sectors. The result has the same column names as
        ''' Get_DocumentosEncargosEntreDatas: the encargo-only columns are fixed zeros or empty, and
        ''' Encargo 0 marks these rows as lines. Amounts split into ValorEntrada (receipts debit)
        ''' and ValorPagamento (receipts credit).
        ''' </summary>
        Public Function Get_ReceitasPagamentosEntreDatas(ByVal lidssector As List(Of Integer), ByVal datainicio As Date, ByVal datafim As Date) As DataTable
            Dim Srv As New UtilService
            Dim sSQL As String
            Dim Where As String

            sSQL = DB.Select(FolhaCofrePrincipal.Columns.Data & " Data",
                FolhaCofreMovimento.Columns.DescricaoMovimento & " DescMov",
                " CAST(" & FolhaCofreMovimento.Columns.NumDoc & " AS VARCHAR)  NumDoc",
                FolhaCofreMovimento.Columns.Fk_TipoMovimentoFolhaCofre & " TipoMov",
                FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ValorPagamento",
                FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ValorEntrada",
                FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento,
                "CAST(0 as FLOAT) as ValorEncargo, 0 as IdFornecedor, CAST(0 AS FLOAT) as Encargo, CAST('' AS VARCHAR(50)) as NumRDF"
                ).From(FolhaCofreMovimento.Schema) _
                    .InnerJoin(FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn, FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn) _
                    .InnerJoin(TipoMovimentoFolhaCofre.Pk_TipoMovimentoFolhaCofreColumn, FolhaCofreMovimento.Fk_TipoMovimentoFolhaCofreColumn) _
                    .BuildSqlStatement

            ' Only types whose internal code is in this fixed list are returned.
            Where = " WHERE " & TipoMovimentoFolhaCofre.Columns.CodigoInternoTipoMovimento & " IN (1, 2, 3, 4, 7, 8, 9, 12, 13, 14, 15)" _
                         & " AND " & Srv.SQLDateGreaterOrEqual(FolhaCofrePrincipal.Columns.Data, "@datainicio") _
                         & " AND " & Srv.SQLDateLessOrEqual(FolhaCofrePrincipal.Columns.Data, "@datafim") _
                         & " AND " & FolhaCofreMovimento.Columns.Fk_Sector & " IN " & UtilService.BuildIN(lidssector, "")

            sSQL = sSQL & Where

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                                        SQL.Parameter("datainicio", datainicio),
                                        SQL.Parameter("datafim", datafim))
            dt.UnNullify()

            Return dt
        End Function

        ''' <summary>
        ''' Returns encargos of the listed sectors and economic year, with RDF dates in the range,
        ''' in the same column layout as Get_ReceitasPagamentosEntreDatas. The line-only columns are
        ''' zero or empty, Encargo is 1 and the total with VAT is ValorEncargo.
        ''' </summary>
        Public Function Get_DocumentosEncargosEntreDatas(ByVal lidssector As List(Of Integer), ByVal datainicio As Date, ByVal datafim As Date, ByVal AnoEconomico As Integer) As DataTable
            Dim Srv As New UtilService
            Dim sSQL As String
            Dim Where As String

            sSQL = DB.Select(Encargo.Columns.DataRDF & " Data",
                "'' as DescMov",
                Encargo.Columns.NumeroFatura & " NumDoc",
                "0 as TipoMov, CAST(0 as FLOAT) as ValorPagamento, CAST(0 as FLOAT) as ValorEntrada",
                Encargo.Columns.Fk_FolhaCofreMovimento,
                Encargo.Columns.ValorTotalComIva & " ValorEncargo",
                Encargo.Columns.Fk_Fornecedor & " IdFornecedor",
                "CAST(1 AS FLOAT) as Encargo",
                "CAST(" & Encargo.Columns.NumeroRDF & " AS VARCHAR) NumRDF"
                ).From(Encargo.Schema) _
                    .BuildSqlStatement

            Where = " WHERE " & Srv.SQLDateGreaterOrEqual(Encargo.Columns.DataRDF, "@datainicio") _
                         & " AND " & Srv.SQLDateLessOrEqual(Encargo.Columns.DataRDF, "@datafim") _
                         & " AND " & Encargo.Columns.Fk_Setor & " IN " & UtilService.BuildIN(lidssector, "") _
                         & " AND " & Encargo.Columns.AnoEconomico & " = @AnoEconomico "

            sSQL = sSQL & Where

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                                        SQL.Parameter("datainicio", datainicio),
                                        SQL.Parameter("datafim", datafim),
                                        SQL.Parameter("AnoEconomico", AnoEconomico))
            dt.UnNullify()

            Return dt
        End Function

        ''' <summary>
        ''' Sums receipts debit and credit for the listed sectors over header dates after 31
        ''' December of the previous year and before datafim. For datafim 10 March this is 1 January
        ''' to 9 March. Item1 is the credit total and Item2 the debit total.
        ''' </summary>
        Public Function GetTotalReceitaePagamentoAteData(ByVal lidssector As List(Of Integer), ByVal datafim As Date) As Tuple(Of Double, Double)
            Dim Srv As New UtilService
            Dim sSQL As String
            Dim Where As String

            sSQL = DB.Select("SUM (" & FolhaCofreMovimento.Columns.ReceitasDespesasDebito & ") ReceitasDespesasDebito", "SUM (" & FolhaCofreMovimento.Columns.ReceitasDespesasCredito & ") ReceitasDespesasCredito"
                ).From(FolhaCofreMovimento.Schema) _
                    .InnerJoin(FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn, FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn) _
                    .BuildSqlStatement

            Where = " WHERE " & Srv.SQLDateLess(FolhaCofrePrincipal.Columns.Data, "@datafim") _
                         & " And " & Srv.SQLDateGreater(FolhaCofrePrincipal.Columns.Data, "@data") _
                         & " AND " & FolhaCofreMovimento.Columns.Fk_Sector & " IN " & UtilService.BuildIN(lidssector, "")

            sSQL = sSQL & Where

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                    SQL.Parameter("datafim", datafim.Date),
                    SQL.Parameter("data", New Date(datafim.Year - 1, 12, 31).Date))

            dt.UnNullify()

            ' A SUM with no rows still returns one NULL row; the Try defaults then turn the NULLs
            ' into 0.
            If dt.Rows.Count = 0 Then
                Return Tuple.Create(0.0, 0.0)
            End If

            Return Tuple.Create(DataRows.Try(Of Double)(dt(0), "ReceitasDespesasCredito", 0), DataRows.Try(Of Double)(dt(0), "ReceitasDespesasDebito", 0))
        End Function

        ''' <summary>
        ''' Sums encargo totals with VAT over the same window (1 January up to the day before
        ''' datafim), using the RDF date and the listed sectors.
        ''' </summary>
        Public Function GetTotalValorEncargosAteData(ByVal lidssector As List(Of Integer), ByVal datafim As Date) As Double
            Dim Srv As New UtilService
            Dim sSQL As String
            Dim Where As String

            sSQL = DB.Select("SUM (" & Encargo.Columns.ValorTotalComIva & ") ValorTotalComIva").From(Encargo.Schema) _
                    .BuildSqlStatement

            Where = " WHERE " & Srv.SQLDateLess(Encargo.Columns.DataRDF, "@datafim") _
                         & " And " & Srv.SQLDateGreater(Encargo.Columns.DataRDF, "@data") _
                         & " AND " & Encargo.Columns.Fk_Setor & " IN " & UtilService.BuildIN(lidssector, "")

            sSQL = sSQL & Where

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                    SQL.Parameter("datafim", datafim.Date),
                    SQL.Parameter("data", New Date(datafim.Year - 1, 12, 31).Date))

            dt.UnNullify()

            If dt.Rows.Count = 0 Then
                Return 0
            End If

            Return DataRows.Try(Of Double)(dt(0), "ValorTotalComIva", 0)
        End Function

        ''' <summary>
        ''' Método para retornar os saldos por setor até ao dia anterior 
        ''' </summary>
        ''' <param name="data">Data </param>
        ''' <param name="pkEscola">PK Escola </param>
        ''' <returns>Retorna a lista dos saldos por setor </returns>
        ''' <remarks></remarks>
        Public Function Get_SaldoAteDiaAnterior(ByVal data As DateTime, ByVal pkEscola As Integer) As List(Of DTOFolhaCofreSaldo)

            ' The sum covers 1 January of the date's year to the day before. For data on 1
            ' January, the end date falls before the start, so BETWEEN matches nothing and the
            ' list is empty.
            Dim diaI As New DateTime(data.Year, 1, 1)
            Dim diaF As Date = DateAdd(DateInterval.Day, -1, data.Date)
            Dim service As New UtilService

            Dim sSQL As String = DB _
            .Select(FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito",
                    FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito",
                    FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito",
                    FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito",
                    Sector.Columns.DescricaoSector & " DescricaoSector") _
                    .From(FolhaCofrePrincipal.Schema) _
                    .InnerJoin(FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn) _
                    .LeftOuterJoin(Sector.Pk_SectorColumn, FolhaCofreMovimento.Fk_SectorColumn) _
                    .BuildSqlStatement
            ' Both bounds are sent as dd-mm-yyyy text so that CONVERT style 105 reads them back as
            ' dates.
            sSQL += "WHERE (" & FolhaCofrePrincipal.Columns.Fk_Escola & " = " & pkEscola & ") "
            sSQL += "AND (" & FolhaCofrePrincipal.Columns.Data & " BETWEEN CONVERT(DATETIME,@inicio,105) AND CONVERT(DATETIME,@fim,105)) "

            Dim tbMovimentos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                                                    SQL.Parameter("inicio", diaI.To_ddmmyyyy_ZeroPadded),
                                                    SQL.Parameter("fim", diaF.To_ddmmyyyy_ZeroPadded))
            ' Totals are keyed by sector description, not id. Lines with no sector (NULL after the
            ' left join) fall back to "" and share one entry, and sectors with the same
            ' description merge.
            Dim result As New Dictionary(Of String, DTOFolhaCofreSaldo)
            Dim service2 As New UtilService

            For Each dr As DataRow In tbMovimentos.Rows
                ' The four amount columns are converted with CDbl, which fails on NULL, so a line
                ' with a NULL amount raises an exception here.
                Dim Rec As Double = CDbl(dr("ReceitasDespesasDebito"))
                Dim ReceitasDespesasCredito As Double = CDbl(dr("ReceitasDespesasCredito"))
                Dim Debito As Double = CDbl(dr("MovimentoBancarioDebito"))
                Dim Credito As Double = CDbl(dr("MovimentoBancarioCredito"))
                Dim DescricaoSector As String = service2.TryGetValue(Of String)(dr("DescricaoSector"), "")

                If result.ContainsKey(DescricaoSector) Then
                    Dim dto As DTOFolhaCofreSaldo = result(DescricaoSector)
                    With dto
                        .ReceitasDespesasDebito += Rec
                        .ReceitasDespesasCredito += ReceitasDespesasCredito
                        .MovimentoBancarioDebito += Debito
                        .MovimentoBancarioCredito += Credito
                    End With
                    result(DescricaoSector) = dto
                Else
                    result(DescricaoSector) = New DTOFolhaCofreSaldo(Rec, ReceitasDespesasCredito, Debito, Credito, DescricaoSector)
                End If

            Next

            Return result.Values.ToList

        End Function

        ''' <summary>
        ''' Computes the opening balances for the day Dia. The cash balance is the starting debit
        ''' plus receipts debit minus receipts credit; the bank balance is the starting credit plus
        ''' bank credit minus bank debit. Both cover 1 January to the day before and are rounded to
        ''' 2 places. Example: starting 100/500 with receipts 50 in and 30 out and bank 20 in and
        ''' 200 out gives cash 120 and bank 320.
        ''' </summary>
        Public Function Get_SaldoAnterior(ByVal AnoEconomico As Integer, ByVal Dia As DateTime, ByVal pkEscola As Integer, ByVal SIncialDebito As Double, ByVal SInicialCredito As Double) As DTOFolhaCofreSaldo
            Dim diaI As New DateTime(AnoEconomico, 1, 1)
            Dim diaF As Date = DateAdd(DateInterval.Day, -1, Dia.Date)

            '' Execução do caso de uso SQL 4811.2 
            ' Primeiro é preciso verificar se existe um SQL após o último dia do SQL anterior 
            ' Ir a saldo inicial, ano económico e compara onde está o value DateTime e ve se é maior ou igual ao ultimo dia do ano anterior 
            ' Se for, usa o último SQL presente 
            ' Se não prossegue 
            Dim service As New UtilService
            Dim SaldoInicialDebito As Double = 0
            Dim SaldoInicialCredito As Double = 0
            Dim saldoATUDebito As Double = 0
            Dim TotCredito As Double = 0

            ''Sempre que se passe um saldo novo pelo parâmetro é porque o caso de uso acima para verificar se foi alterado o saldo inicial já foi feito 
            If SIncialDebito <> 0 Or SInicialCredito <> 0 Then
                SaldoInicialDebito = SIncialDebito
                SaldoInicialCredito = SInicialCredito
            Else

                Dim EnResp As DataSet = DB.Select(InovarDal.DALSASE.AnoEconomico.Columns.SaldoInicialDebito, InovarDal.DALSASE.AnoEconomico.Columns.SaldoInicialCredito).From(InovarDal.DALSASE.AnoEconomico.Schema) _
                        .Where(InovarDal.DALSASE.AnoEconomico.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                        .And(InovarDal.DALSASE.AnoEconomico.Columns.AnoEconomicoX).IsEqualTo(AnoEconomico).ExecuteDataSet()

                ' A missing year record, or NULL values in it, leaves the starting balances at 0.
                If EnResp.Tables(0).Rows.Count <> 0 Then

                    If EnResp.Tables(0).Rows(0)("SaldoInicialDebito") IsNot DBNull.Value Then
                        SaldoInicialDebito = CDbl(EnResp.Tables(0).Rows(0)("SaldoInicialDebito"))
                    End If

                    If EnResp.Tables(0).Rows(0)("SaldoInicialCredito") IsNot DBNull.Value Then
                        SaldoInicialCredito = CDbl(EnResp.Tables(0).Rows(0)("SaldoInicialCredito"))
                    End If
                End If
            End If


            Dim sSQL As String = DB _
            .Select(FolhaCofreMovimento.Columns.ReceitasDespesasDebito & " ReceitasDespesasDebito",
                    FolhaCofreMovimento.Columns.ReceitasDespesasCredito & " ReceitasDespesasCredito",
                    FolhaCofreMovimento.Columns.MovimentoBancarioDebito & " MovimentoBancarioDebito",
                    FolhaCofreMovimento.Columns.MovimentoBancarioCredito & " MovimentoBancarioCredito",
                    Sector.Columns.DescricaoSector & " DescricaoSector") _
                    .From(FolhaCofrePrincipal.Schema) _
                    .InnerJoin(FolhaCofreMovimento.Fk_FolhaCofrePrincipalColumn, FolhaCofrePrincipal.Pk_FolhaCofrePrincipalColumn) _
                    .LeftOuterJoin(Sector.Pk_SectorColumn, FolhaCofreMovimento.Fk_SectorColumn) _
                    .BuildSqlStatement
            sSQL += "WHERE (" & FolhaCofrePrincipal.Columns.Fk_Escola & " = @pkEscola) "
            sSQL += "AND (" & FolhaCofrePrincipal.Columns.Data & " BETWEEN CONVERT(DATETIME,@inicio,105) AND CONVERT(DATETIME,@fim,105)) "


            ''VOU SÓ BUSCAR POR CAUSA DO SALDO ANTERIOR 
            Dim tbMovimentos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                                                    SQL.Parameter("pkEscola", pkEscola),
                                                    SQL.Parameter("inicio", diaI.To_ddmmyyyy_ZeroPadded),
                                                    SQL.Parameter("fim", diaF.To_ddmmyyyy_ZeroPadded))


            ' Here too CDbl assumes none of the four amounts is NULL.
            For Each dr As DataRow In tbMovimentos.Rows
                Dim Debito As Double = CDbl(dr("ReceitasDespesasDebito"))
                Dim Credito As Double = CDbl(dr("ReceitasDespesasCredito"))

                Dim DebitoBanco As Double = CDbl(dr("MovimentoBancarioDebito"))
                Dim CreditoBanco As Double = CDbl(dr("MovimentoBancarioCredito"))

                SaldoInicialDebito += Debito
                TotCredito += Credito
                saldoATUDebito += DebitoBanco
                SaldoInicialCredito += CreditoBanco
            Next
            Dim resD As Double

            resD = UtilService.Arredonda(SaldoInicialDebito - TotCredito, 2)

            Dim resC As Double

            resC = UtilService.Arredonda(SaldoInicialCredito - saldoATUDebito, 2)

            ' Only the first (cash) and fourth (bank) positions are filled, which are the two
            ' fields Get_Movimentos reads.
            Dim DtoSoldoAnterior As New DTOFolhaCofreSaldo(resD, 0, 0, resC, "")
            Return DtoSoldoAnterior
        End Function


        ''' <summary>
        ''' Método que retorna os detalhes de crédito do saldo inicial para impressão da folha cofre 
        ''' </summary>
        ''' <param name="data">Data do dia a Imprimir</param>
        ''' <param name="pkEscola">PK da escola</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Get_SaldoAteDiaAnteriorSectoresPrincipais(ByVal data As DateTime, ByVal pkEscola As Integer) As Dictionary(Of String, Double)

            ' Only the year of data is passed on, so every day of a year returns the same credit
            ' breakdown of that year's opening balance.
            Dim result As New Dictionary(Of String, DTOFolhaCofreSaldo)
            Dim service As New UtilService
            Dim srv As New AnoEconomicoService
            Dim dto As DTOFolhaCofreSaldoInicial = srv.Get_SaldoInicialImpressaoFolhaCofre(data.Year, pkEscola)
            Return dto.CreditoDetalhes
        End Function

        ''' <summary>
        ''' Retorna as datas das folhas cofre do mês, precedidas de "--". 
        ''' </summary>
        ''' <param name="IDEscola">ID da escola</param>
        ''' <param name="AnoEconomico">Ano económico</param>
        ''' <param name="Mes">Mês</param>
        ''' <returns>Lista das datas (dd-mm-aaaa) das folhas cofre do mês. </returns>
        ''' <remarks></remarks>
        Public Function GetDatasFolhaCofreDoMes(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal Mes As Integer) As List(Of String)
            ' The list starts with "--". The rest are the month's distinct sheet dates for the
            ' school, in ascending order as dd-mm-yyyy.
            Dim result As New List(Of String)
            Dim service As New UtilService
            result.Add("--")

            Dim sSQL As String = "SELECT " & FolhaCofrePrincipal.Columns.Data
            sSQL += " FROM " & Tables.FolhaCofrePrincipal & " "
            sSQL += "WHERE (" & FolhaCofrePrincipal.Columns.Fk_Escola & " = @IDEscola) AND (YEAR(" & FolhaCofrePrincipal.Columns.Data & ") = @AnoEconomico) AND (MONTH(" & FolhaCofrePrincipal.Columns.Data & ") = @Mes) "
            sSQL += "GROUP BY " & FolhaCofrePrincipal.Columns.Data & " "
            sSQL += "ORDER BY " & FolhaCofrePrincipal.Columns.Data & " "

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sSQL,
                                        SQL.Parameter("IDEscola", IDEscola),
                                        SQL.Parameter("AnoEconomico", AnoEconomico),
                                        SQL.Parameter("Mes", Mes))

            For Each r As DataRow In dt.Rows
                Dim valueDate As Date = UtilService.CDateMinha(CStr(r("Data")))
                result.Add(valueDate.To_ddmmyyyy_ZeroPadded)
            Next

            Return result
        End Function


        ''' <summary>
        ''' Check if Id of Folha Cofre Exists
        ''' </summary>
        ''' <param name="idFolhaCofre">Id Folha Cofre</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckFolhaCofreExiste(ByVal idFolhaCofre As Integer) As Boolean
            ' Checks a movement line's key, not a header's; true when the line exists.
            Dim dtFolhaCofre As DataTable = DB.Select(FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento).From(FolhaCofreMovimento.Schema).Where(FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento).IsEqualTo(idFolhaCofre).ExecuteDataSet.Tables(0)

            Dim res As Boolean = False

            If dtFolhaCofre.Rows.Count > 0 Then
                res = True
            End If


            Return res
        End Function


        ''' <summary>
        ''' Result(0) - Número de cheque     Result(1) - Descrição 
        ''' </summary>
        ''' <param name="IDFolhaCofreMovimento"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDadosPagamentoFolhaCofreParaImpressoes(ByVal IDFolhaCofreMovimento As Integer) As List(Of String)
            ' Always returns two strings. The first is the line's NumDoc and the second is text
            ' from a description. When the line has a parent, the parent's description is used, so
            ' every detail of a group prints the same text. The text is copied only if the
            ' description contains "Cheque nº " (any case), and always from the tenth character,
            ' wherever the phrase appears.
            Dim result As New List(Of String)

            result.Add("")
            result.Add("")

            Dim Movimento As New FolhaCofreMovimento(IDFolhaCofreMovimento)
            If Not Movimento.IsNew Then

                result(0) = Movimento.NumDoc

                '' Deve dar a ficha do principal .. pois o que será impresso será o principal (sempre) 
                If Movimento.Fk_FolhaCofreMovimentoHasValue Then
                    Dim MovPrincipal As New FolhaCofreMovimento(Movimento.Fk_FolhaCofreMovimento)
                    Dim Desc As String = MovPrincipal.DescricaoMovimento
                    If InStr(Desc, "Cheque nº ", CompareMethod.Text) <> 0 Then
                        result(1) = Mid(Desc, 10, Len(Desc))
                    End If
                Else
                    Dim Desc As String = Movimento.DescricaoMovimento
                    If InStr(Desc, "Cheque nº ", CompareMethod.Text) <> 0 Then
                        result(1) = Mid(Desc, 10, Len(Desc))
                    End If
                End If

            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns the encargo keys of the group a line belongs to. For type key 10, the encargo
        ''' linked to the line itself is added first. The method then moves to the line's parent, if
        ''' it has one, and adds the encargo of each of that parent's details in NumDoc order,
        ''' skipping keys already in the list.
        ''' </summary>
        Public Function GetDocumentoRDFFolhaCofre(ByVal IDFolhaCofreMovimento As Integer) As List(Of Integer)
            Dim result As New List(Of Integer)

            Dim FolhaCofre As New FolhaCofreMovimento(IDFolhaCofreMovimento)
            If FolhaCofre.Fk_TipoMovimentoFolhaCofre = 10 Then
                Dim encargoMovimento As New Encargo(Encargo.Columns.Fk_FolhaCofreMovimento, IDFolhaCofreMovimento)
                result.Add(encargoMovimento.Pk_Encargo)
            End If

            If FolhaCofre.Fk_FolhaCofreMovimento <> 0 Then
                IDFolhaCofreMovimento = FolhaCofre.Fk_FolhaCofreMovimento
            End If


            Dim dtFolhaCofre As DataSet = DB.Select(FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento).From(FolhaCofreMovimento.Schema).Where(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento).IsEqualTo(IDFolhaCofreMovimento).OrderAsc(FolhaCofreMovimento.Columns.NumDoc).ExecuteDataSet()

            For Each dr As DataRow In dtFolhaCofre.Tables(0).Rows
                Dim IDFolhaCofre As Integer = DataRows.Try(dr, "Pk_FolhaCofreMovimento", 0)
                Dim oEncarg As New Encargo(Encargo.Columns.Fk_FolhaCofreMovimento, IDFolhaCofre)
                If result.Contains(oEncarg.Pk_Encargo) = False Then
                    result.Add(oEncarg.Pk_Encargo)
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Retorna a lista de Fornecedores pronta a ser exportada para o ficheiro Transferencia 
        ''' </summary>
        ''' <param name="LPksFolhaCofre"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDocumentoRDFFolhaCofreParaFicheiroTransf(ByVal LPksFolhaCofre As List(Of Integer)) As List(Of DTOFornecedor)
            ' Builds one supplier entry per given line for a transfer file. It moves to the group
            ' parent and reads the supplier of each detail's encargo, identified as name#IBAN or
            ' name#NIB when IBAN is blank. If two different identities appear, the entry becomes
            ' "Vários Fornecedores" with blank bank data. Otherwise the last detail read supplies
            ' the name, codes and invoice number.
            Dim service As New UtilService
            Dim res As New List(Of DTOFornecedor)

            For i As Integer = 0 To LPksFolhaCofre.Count - 1
                Dim IDFolhaCofre As Integer = LPksFolhaCofre(i)

                '' Folhas cofre que têm movimento sem ficha retiram isso e marcam. 
                Dim FC As New FolhaCofreMovimento(IDFolhaCofre)
                If FC.Fk_FolhaCofreMovimento <> 0 Then
                    IDFolhaCofre = FC.Fk_FolhaCofreMovimento
                End If
                ''Fim do caso de não obtenção da guia de entrada 

                Dim dtFolhaCofre As DataSet = DB.Select(FolhaCofreMovimento.Columns.Pk_FolhaCofreMovimento).From(FolhaCofreMovimento.Schema).Where(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento).IsEqualTo(IDFolhaCofre).OrderAsc(FolhaCofreMovimento.Columns.NumDoc).ExecuteDataSet()
                Dim ListaFornecedoresGuia As New List(Of String)

                Dim IDFornecedor As Integer = 0
                Dim NomeFornecedor As String = ""
                Dim Nib As String = ""
                Dim Iban As String = ""
                Dim Bic As String = ""
                Dim faturas As String = ""            '' por causa da referencia da fatura 
                Dim CodigoF As String = ""

                For Each dr As DataRow In dtFolhaCofre.Tables(0).Rows
                    Dim IDFolhaCofreX As Integer = DataRows.Try(dr, "Pk_FolhaCofreMovimento", 0)
                    Dim oEncarg As New Encargo(Encargo.Columns.Fk_FolhaCofreMovimento, IDFolhaCofreX)
                    Dim objFornecedor As New InovarDal.DALIDENT.Fornecedor(oEncarg.Fk_Fornecedor)
                    IDFornecedor = objFornecedor.Pk_Fornecedor
                    Dim IbanFornecedor As String = ""
                    CodigoF = objFornecedor.CodigoFornecedor
                    NomeFornecedor = objFornecedor.Nome
                    IbanFornecedor = objFornecedor.Nib
                    ' Dots, hyphens and commas are removed from NIB and IBAN.
                    Nib = Replace(Replace(Replace(service.TryGetValue(Of String)(IbanFornecedor, ""), ".", ""), "-", ""), ",", "")
                    Iban = Replace(Replace(Replace(service.TryGetValue(Of String)(objFornecedor.Iban, ""), ".", ""), "-", ""), ",", "")
                    Bic = objFornecedor.Swift_Bic
                    faturas = oEncarg.NumeroFatura

                    Dim idTotal = NomeFornecedor & "#"
                    If Trim(Iban) <> "" Then
                        idTotal &= Iban
                    Else
                        idTotal &= Nib
                    End If
                    If Not ListaFornecedoresGuia.Contains(idTotal) Then
                        ListaFornecedoresGuia.Add(idTotal)
                    End If
                    ' The loop stops once a second identity is seen, because the entry will be the
                    ' combined one anyway.
                    If ListaFornecedoresGuia.Count > 1 Then
                        Exit For
                    End If
                Next
                If ListaFornecedoresGuia.Count > 1 Then
                    IDFornecedor = 0
                    NomeFornecedor = "Vários Fornecedores"
                    Nib = ""
                    Iban = ""
                    Bic = ""
                End If

                ' The amount is the bank debit of the line as given, not of the group parent found
                ' above.
                res.Add(New DTOFornecedor(IDFornecedor, "", True, NomeFornecedor, "", "", 0, "", "", "", Nib, "", "", "", "", "", "", CStr(FC.MovimentoBancarioDebito), faturas, Iban, Bic, 0, CodigoF))

            Next

            Return res
        End Function

        ''' <summary>
        ''' Reverses a cheque group on the day Dia. A type-9 line on that day's sheet repeats the
        ''' group parent with every amount negated (bank debit 300 becomes -300) and " (Estorno)"
        ''' added to its description. Unless EstornoApenasMovCheque is set, each detail is reversed
        ''' the same way under the new line, and its encargo's payment date is cleared.
        ''' </summary>
        Public Sub Save_EstornoCheque(ByVal FKEscola As Integer, ByVal PKFolhaCofreMov As Integer, ByVal EstornoApenasMovCheque As Boolean, ByVal Dia As Date, ByVal UsaProgramaContabilidade As Boolean, ByVal LogUtilizadorIP As String)
            Dim Cheque As New FolhaCofreMovimento(PKFolhaCofreMov)
            Dim _PKFolhaCofreMov As Integer = PKFolhaCofreMov
            Dim _pkFolhaPrincipal As Integer = Get_PKFolhaCofrePrincipal(Dia, FKEscola)
            If Cheque.Fk_FolhaCofreMovimentoHasValue Then
                If Cheque.Fk_FolhaCofreMovimento <> 0 Then
                    _PKFolhaCofreMov = Cheque.Fk_FolhaCofreMovimento
                End If
            End If

            ' Automatic numbering for type 9 frees a single slot after the highest number up to
            ' Dia.
            Dim _ndoc As Integer = Get_NumDoc(Dia, FKEscola, 0, 9, UsaProgramaContabilidade, LogUtilizadorIP)
            Dim _UltMovCheque As New FolhaCofreMovimento(_PKFolhaCofreMov)

            Dim movEstorno As New FolhaCofreMovimento(0)
            movEstorno.Fk_FolhaCofreMovimento = 0
            movEstorno.Fk_FolhaCofrePrincipal = _pkFolhaPrincipal
            movEstorno.Fk_TipoMovimentoFolhaCofre = 9
            movEstorno.DescricaoMovimento = _UltMovCheque.DescricaoMovimento & " (Estorno)"
            movEstorno.NumDoc = _ndoc

            movEstorno.Fk_Sector = _UltMovCheque.Fk_Sector

            movEstorno.ReceitasDespesasDebito = -1 * _UltMovCheque.ReceitasDespesasDebito
            movEstorno.ReceitasDespesasCredito = -1 * _UltMovCheque.ReceitasDespesasCredito
            movEstorno.MovimentoBancarioDebito = -1 * _UltMovCheque.MovimentoBancarioDebito
            movEstorno.MovimentoBancarioCredito = -1 * _UltMovCheque.MovimentoBancarioCredito

            movEstorno.Observacoes = ""

            movEstorno.Save(LogUtilizadorIP)

            If EstornoApenasMovCheque = False Then
                Dim Res As DataSet = DB.Select().From(FolhaCofreMovimento.Schema) _
                            .Where(FolhaCofreMovimento.Columns.Fk_FolhaCofreMovimento).IsEqualTo(_PKFolhaCofreMov).OrderAsc(FolhaCofreMovimento.Columns.NumDoc).ExecuteDataSet()

                For Each r As DataRow In Res.Tables(0).Rows
                    '' Estornar as despesas
                    _ndoc = Get_NumDoc(Dia, FKEscola, 0, 9, UsaProgramaContabilidade, LogUtilizadorIP)
                    ' Each detail reversal asks for a new number after the reversal line was
                    ' saved. The highest number now includes it, so the details follow it: the
                    ' header takes n and the details n+1, n+2 and so on.
                    Dim movSubEstorno As New FolhaCofreMovimento(0)
                    movSubEstorno.Fk_FolhaCofreMovimento = movEstorno.Pk_FolhaCofreMovimento
                    movSubEstorno.Fk_FolhaCofrePrincipal = _pkFolhaPrincipal
                    movSubEstorno.Fk_TipoMovimentoFolhaCofre = 9
                    movSubEstorno.DescricaoMovimento = DataRows.Try(Of String)(r, "DescricaoMovimento", "") & " (Estorno)"
                    movSubEstorno.NumDoc = _ndoc
                    movSubEstorno.Fk_Sector = DataRows.Try(r, "Fk_Sector", 0)

                    movSubEstorno.ReceitasDespesasDebito = -1 * DataRows.Try(Of Double)(r, "ReceitasDespesasDebito", 0)
                    movSubEstorno.ReceitasDespesasCredito = -1 * DataRows.Try(Of Double)(r, "ReceitasDespesasCredito", 0)
                    movSubEstorno.MovimentoBancarioDebito = -1 * DataRows.Try(Of Double)(r, "MovimentoBancarioDebito", 0)
                    movSubEstorno.MovimentoBancarioCredito = -1 * DataRows.Try(Of Double)(r, "MovimentoBancarioCredito", 0)

                    movSubEstorno.Observacoes = ""

                    movSubEstorno.Save(LogUtilizadorIP)

                    ' Only the payment date is cleared; the encargo's payment form and line link
                    ' stay as they were.
                    Dim Enc As New Encargo(Encargo.Columns.Fk_FolhaCofreMovimento, DataRows.Try(r, "Pk_FolhaCofreMovimento"))
                    If Not Enc.IsNew Then
                        Enc.DataPagamentoHasValue = False
                        Enc.Save(LogUtilizadorIP)
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Método que retorna quando é que um documento foi gravado na Contabilidade APENAS se veio ao iacc e está gravado nos 2 sítios ao mesmo tempo 
        ''' </summary>
        ''' <param name="IdFolhaCofre">Id do documento</param>
        ''' <returns>Indicação se foi gravado ou não sendo que se estiver no True é porque veio à primeira para o iacc </returns>
        ''' <remarks></remarks>
        Public Function VerificaSeExisteRegistoFolhaCofreContabilidade(ByVal IdFolhaCofre As Integer) As Boolean
            ' Queries the accounting database through its own SubSonic provider. It returns true
            ' when a registration row links this line to an accounting sheet that still exists,
            ' because the inner join drops rows whose sheet is missing.
            Dim sSQL As String
            sSQL = "SELECT FK_FolhaCofre,FK_FolhaCofreMovimentoASE "
            sSQL += "FROM D_RegistoFolhaCofreMovimentoASE "
            sSQL += "INNER JOIN M_FolhaCofre on M_FolhaCofre.PK_FolhaCofre=D_RegistoFolhaCofreMovimentoASE.FK_FolhaCofre "
            sSQL += "WHERE D_RegistoFolhaCofreMovimentoASE.FK_FolhaCofreMovimentoASE = @IdFolhaCofre"
            Dim ssqlProvider = SubSonic.DataService.GetInstance("SubSonicProviderContabilidade").DefaultConnectionString
            Dim t As DataTable = SQL.Q(ssqlProvider, sSQL, SQL.Parameter("IdFolhaCofre", IdFolhaCofre))
            Return If(t.Rows.Count > 0, True, False)
        End Function


    End Class


End Namespace
