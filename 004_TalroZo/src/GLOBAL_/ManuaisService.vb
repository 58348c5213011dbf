' Reads school manuals and their per-year rows (ManualEscolarAnoLetivo) with SubSonic queries and
' turns them into Models.Manual lists. HashManuaisAnosLetivos builds a lookup of one year row per
' manual, and both GetManuaisByIDAno overloads use it to decide which manuals are returned. The
' single-year overload reads a joined DataTable into Helper rows and takes the price and link
' fields from that year's row. The multi-year overload loads manual entities and all year rows for
' the requested years, then builds one list per year in memory, priced by the reference price.
Imports InovarDal.DALIDENT
Imports SubSonic
Imports System.Runtime.CompilerServices
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports ManuaisEscolares

Namespace GLOBAL_
Public Class ManuaisService
    Public Class Helper
        Public Property Pk_ManualEscolar As Integer
        Public Property Titulo As String
        Public Property Fk_AnoEscolar As Integer
        Public Property Fk_AnoEscolarRefer As Integer
        Public Property Editora As String
        Public Property Isbn As String
        Public Property Autores As String
        Public Property Codigo As String
        Public Property PrecoReferencia As Double
        Public Property Disciplina As String
        Public Property Disponivel As Boolean
        Public Property Preco As Double

    End Class


    ''' <summary>
    ''' Maps each manual ID to a single ManualEscolarAnoLetivo row; IDs with no row get no key.
    ''' Given IDAno, only the rows of that school year are kept.
    ''' </summary>
    Public Function HashManuaisAnosLetivos(IDsManuais As IEnumerable(Of Integer), Optional IDAno As Integer? = Nothing) As Dictionary(Of Integer, ManualEscolarAnoLetivo)
        Dim Dic As Dictionary(Of Integer, ManualEscolarAnoLetivo) = New Dictionary(Of Integer, ManualEscolarAnoLetivo)
        ' An empty ID list returns the empty map before any query is built, so no IN clause with
        ' no values is sent.
        If Not IDsManuais.Any() Then Return Dic
        
        ' Rows of every school year are fetched for the listed manuals, and the year filter is
        ' applied afterwards in memory.
        Dim Manuais = DB.Select() _
            .From(ManualEscolarAnoLetivo.Schema) _
            .Where(ManualEscolarAnoLetivo.Columns.Fk_ManualEscolar).In(IDsManuais) _
                    .ExecuteAsCollection(Of ManualEscolarAnoLetivoCollection)

        For Each ManualAnoLetivo In Manuais
            If IDAno.HasValue AndAlso ManualAnoLetivo.Fk_AnoEscolar <> IDAno.Value Then Continue For
            ' This assigns by key rather than calling Add, so when several rows of one manual pass
            ' the filter, the later one replaces the earlier and no duplicate-key error is raised.
            ' For example, rows (manual 7, year 3) then (manual 7, year 4) with no IDAno leave the
            ' year-4 row under key 7.
            Dic(ManualAnoLetivo.Fk_ManualEscolar) = ManualAnoLetivo
        Next

        Return Dic
    End Function

    Public Function GetManuaisByIDAno(IDAno As Integer) As List(Of Models.Manual)
        ' The inner join yields one row per manual and year row of IDAno. A manual with two rows
        ' for that year appears twice, and a manual with none is left out.
        Dim Manuais As DataTable = DB.Select(ManualEscolar.Columns.Pk_ManualEscolar,
                 ManualEscolar.Columns.Titulo,
                 ManualEscolar.Columns.Fk_AnoEscolarRefer,
                 ManualEscolar.Columns.Editora,
                 ManualEscolar.Columns.Isbn,
                 ManualEscolar.Columns.Autores,
                 ManualEscolar.Columns.Codigo,
                 ManualEscolar.Columns.PrecoReferencia,
                 ManualEscolar.Columns.Disciplina,
                 ManualEscolar.Columns.EstaDisponivel,
                 ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar,
                 ManualEscolarAnoLetivo.Columns.Preco
                 ) _
                .From(ManualEscolar.Schema) _
                .InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn) _
                .Where(ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar).IsEqualTo(IDAno) _
                    .ExecuteDataSet.Tables(0)

        Dim MansAl As New List(Of Helper)

        ' Each field goes through DataRows.Try with the fallback given here: 0 for keys and
        ' prices, "" for text and False for availability. PrecoReferencia is read with no explicit
        ' fallback.
        For Each Manual As DataRow In Manuais.Rows
            MansAl.Add(
                New Helper With {
                    .Pk_ManualEscolar = DataRows.Try(Manual, ManualEscolar.Columns.Pk_ManualEscolar, 0),
                    .Titulo = DataRows.Try(Of String)(Manual, ManualEscolar.Columns.Titulo, ""),
                    .Fk_AnoEscolar = DataRows.Try(Manual, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, 0),
                    .Fk_AnoEscolarRefer = DataRows.Try(Manual, ManualEscolar.Columns.Fk_AnoEscolarRefer, 0),
                    .Editora = DataRows.Try(Of String)(Manual, ManualEscolar.Columns.Editora, ""),
                    .Isbn = DataRows.Try(Of String)(Manual, ManualEscolar.Columns.Isbn, ""),
                    .Autores = DataRows.Try(Of String)(Manual, ManualEscolar.Columns.Autores, ""),
                    .Codigo = DataRows.Try(Of String)(Manual, ManualEscolar.Columns.Codigo, ""),
                    .Preco = DataRows.Try(Of Double)(Manual, ManualEscolarAnoLetivo.Columns.Preco, 0),
                    .Disciplina = DataRows.Try(Of String)(Manual, ManualEscolar.Columns.Disciplina, ""),
                    .Disponivel = DataRows.Try(Of Boolean)(Manual, ManualEscolar.Columns.EstaDisponivel, False),
                    .PrecoReferencia = DataRows.Try(Of Double)(Manual, ManualEscolar.Columns.PrecoReferencia)
                    }
            )
        Next

        ' Distinct keeps an ID from repeating in the IN list when a manual came back more than
        ' once from the join. Passing IDAno limits dic to rows of the same year as the join.
        Dim dic = HashManuaisAnosLetivos(MansAl.Select(Function(x) x.Pk_ManualEscolar).Distinct, IDAno)

        ' Only manuals with a key in dic are returned. The link ID, school, Profissional,
        ' Recorrente, UnidadesIniciais and AnoLetivo come from the manual's row of IDAno kept in dic.
        Dim manuaisDisp = From Manual In MansAl
                          Where dic.ContainsKey(Manual.Pk_ManualEscolar)
                          Select New Models.Manual With {
                              .Fk_AnoEscolarRef = Manual.Fk_AnoEscolarRefer,
                              .Fk_AnoEscolar = Manual.Fk_AnoEscolar,
                              .ID_ManualEscolarAnoLetivo = dic(Manual.Pk_ManualEscolar).Pk_ManualEscolarAnoLetivo,
                              .Disponivel = Manual.Disponivel,
                              .Autores = Manual.Autores,
                              .Codigo = Manual.Codigo,
                              .Disciplina = Manual.Disciplina,
                              .Editora = Manual.Editora,
                              .IDEscola = dic(Manual.Pk_ManualEscolar).Fk_EscolaAgrupamento,
                              .IDManual = Manual.Pk_ManualEscolar,
                              .ISBN = Manual.Isbn,
                              .Preco = Manual.Preco,
                              .PrecoStr = Manual.Preco.ToString,
                              .Profissional = dic(Manual.Pk_ManualEscolar).Profissional,
                              .Recorrente = dic(Manual.Pk_ManualEscolar).Recorrente,
                              .Titulo = Manual.Titulo,
                              .UnidadesIniciais = dic(Manual.Pk_ManualEscolar).UnidadesIniciais,
                              .AnoLetivo = dic(Manual.Pk_ManualEscolar).AnoLectivo
                          }
        ' The query runs here. A manual that appeared twice in MansAl yields two models, each with
        ' its own Preco but with the same link ID, school and other link fields from the single
        ' row held in dic.
        Return manuaisDisp.ToList()
    End Function


    Public Function GetManuaisByIDAno(IDsAno As Integer()) As Dictionary(Of Integer, List(Of Models.Manual))

        ' Every requested year gets a key in the loop below, so a year with no manuals maps to an
        ' empty list instead of being absent.
        Dim Dic As Dictionary(Of Integer, List(Of Models.Manual)) = New Dictionary(Of Integer, List(Of Models.Manual))
        Dim MansAl As New List(Of Helper)


        ' One query covers all requested years, so a manual can come back once per matching year
        ' row; the GroupBy in the loop collapses these repeats.
        Dim Manuais As ManualEscolarCollection = DB.Select(ManualEscolar.Columns.Pk_ManualEscolar,
                    ManualEscolar.Columns.Titulo,
                    ManualEscolar.Columns.Fk_AnoEscolarRefer,
                    ManualEscolar.Columns.Editora,
                    ManualEscolar.Columns.Isbn,
                    ManualEscolar.Columns.Autores,
                    ManualEscolar.Columns.Codigo,
                    ManualEscolar.Columns.PrecoReferencia,
                    ManualEscolar.Columns.Disciplina,
                    ManualEscolar.Columns.EstaDisponivel,
                    ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar,
                    ManualEscolarAnoLetivo.Columns.Preco
                    ) _
                    .From(ManualEscolar.Schema) _
                    .InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn) _
                    .Where(ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar).In(IDsAno) _
                    .ExecuteAsCollection(Of ManualEscolarCollection)

        ' The per-school fields below come from the manual's row of each requested ID in links.
        Dim dicManAL = HashManuaisAnosLetivos(Manuais.Distinct(ManualEscolar.Columns.Pk_ManualEscolar))

        ' All year rows for the requested years are loaded once, so each year's lookup in the loop
        ' runs in memory rather than as one query per year.
        Dim links = DB.Select().From(ManualEscolarAnoLetivo.Schema) _
            .Where(ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar).In(IDsAno) _
            .ExecuteAsCollection(Of ManualEscolarAnoLetivoCollection)

        ' A repeated ID in IDsAno rebuilds and overwrites the same key.
        For Each ID In IDsAno

            ' One entity is kept per manual, and link is the first year row that matches both that
            ' manual and this ID; a manual without such a row is skipped for this year. For
            ' example, with IDsAno {5, 6} and manual 10 linked only to 5, the manual appears in
            ' Dic(5) and Dic(6) stays empty. Unlike the single-year overload, Preco comes from
            ' PrecoReferencia, Ativo is filled, and Fk_AnoEscolar and ID_ManualEscolarAnoLetivo
            ' are left unset.
            Dic(ID) = (From Manual In Manuais.GroupBy(Function(m) m.Pk_ManualEscolar).Select(Function(g) g.First())
                           Let link = links.FirstOrDefault(Function(l) l.Fk_ManualEscolar = Manual.Pk_ManualEscolar AndAlso l.Fk_AnoEscolar = ID)
                           Where dicManAL.ContainsKey(Manual.Pk_ManualEscolar) AndAlso link IsNot Nothing
                           Select New Models.Manual With {
                              .Fk_AnoEscolarRef = Manual.Fk_AnoEscolarRefer,
                              .Disponivel = Manual.EstaDisponivel,
                              .Autores = Manual.Autores,
                              .Codigo = Manual.Codigo,
                              .Disciplina = Manual.Disciplina,
                              .Editora = Manual.Editora,
                              .IDEscola = link.Fk_EscolaAgrupamento,
                              .IDManual = Manual.Pk_ManualEscolar,
                              .ISBN = Manual.Isbn,
                              .Preco = Manual.PrecoReferencia,
                              .PrecoStr = Manual.PrecoReferencia.ToString,
                              .Profissional = link.Profissional,
                              .Recorrente = link.Recorrente,
                              .Titulo = Manual.Titulo,
                              .UnidadesIniciais = link.UnidadesIniciais,
                              .AnoLetivo = link.AnoLectivo,
                              .Ativo = link.Ativo
                          }).ToList()
        Next

        Return Dic
    End Function

End Class
End Namespace
