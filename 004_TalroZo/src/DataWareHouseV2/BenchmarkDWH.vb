' Times two warehouse loaders against each other and returns a plain-text report. RunBenchmark
' calls MeasureRun once per loader, and each run keeps the last warehouse it built. CheckIntegrity
' then serializes both warehouses. Before comparing them, CanonicalJson and SortToken normalise
' the JSON so that array order is ignored. The report also lists the per-phase timings of the last
' V2 loader that finished.
Imports Newtonsoft
Imports System.IO

Namespace DataWareHouseV2
    Public Class BenchmarkDWH

        ''' <summary>
        ''' Holds the measurements for one loader. The counters are deltas taken across all
        ''' iterations, and LastWareHouse is the only built warehouse kept for the integrity check.
        ''' </summary>
        Private Class RunResult
            Public Property Label As String
            Public Property Iterations As Integer
            Public Property TotalMs As Long
            Public Property GcGen0 As Integer
            Public Property GcGen1 As Integer
            Public Property GcGen2 As Integer
            Public Property MemDeltaKB As Integer
            Public Property LastWareHouse As DW.WareHouse
        End Class
        ''' <summary>
        ''' V1 is always measured first and V2 second. If iterations is zero or negative, no loader
        ''' runs, both LastWareHouse values stay Nothing, and the integrity line reports that.
        ''' </summary>
        Public Shared Function RunBenchmark(anoLetivo As Integer, escolaAcores As Boolean, nifEscola As String, Optional iterations As Integer = 3) As String
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine($"=== DWH Loader Benchmark  (anoLetivo={anoLetivo}, iterations={iterations}) ===")
            sb.AppendLine()

            ' Actual measured runs
            Dim v1 = MeasureRun("V1", iterations, Function() New DataWareHouseLoader(anoLetivo, escolaAcores, nifEscola, Nothing).GetWareHouse())
            ' The lambda captures this variable. It is assigned only after GetWareHouse returns,
            ' so it holds the last loader that completed, and that loader feeds the phase
            ' breakdown.
            Dim v2Loader As DataWareHouseLoaderV2 = Nothing
            Dim v2 = MeasureRun("V2", iterations, Function()
                                                      Dim l = New DataWareHouseLoaderV2(anoLetivo, escolaAcores, nifEscola, Nothing)
                                                      Dim wh = l.GetWareHouse()
                                                      v2Loader = l
                                                      Return wh
                                                  End Function)

            ' Integrity check
            Dim integrityResult = CheckIntegrity(v1.LastWareHouse, v2.LastWareHouse)
            ' Summary table
            sb.AppendLine($"  {"Version",-6} {"Total ms",10} {"Avg ms",8} {"GC gen0",9} {"GC gen1",9} {"GC gen2",9} {"Mem delta KB",14}")
            sb.AppendLine($"  {New String("-"c, 70)}")
            AppendRunLine(sb, v1)
            AppendRunLine(sb, v2)
            sb.AppendLine()
            ' For example, V1 = 900 ms and V2 = 300 ms gives 3.00x and 600 ms saved. When V2
            ' measures 0 ms, the speedup is shown as 0 instead of dividing by zero.
            Dim speedup = If(v2.TotalMs > 0, CDbl(v1.TotalMs) / CDbl(v2.TotalMs), 0)
            sb.AppendLine($"  Speedup V2 vs V1 : {speedup:F2}x  ({v1.TotalMs - v2.TotalMs} ms saved over {iterations} iterations)")
            sb.AppendLine()
            sb.AppendLine($"  Integrity        : {integrityResult}")
            sb.AppendLine()

            ' Phase breakdown from last V2 run
            If v2Loader IsNot Nothing AndAlso v2Loader.PhaseTimings.Count > 0 Then
                sb.AppendLine("  --- V2 Phase Breakdown (last iteration, sorted by time desc) ---")
                sb.AppendLine($"  {"Phase",-40} {"ms",8}")
                sb.AppendLine($"  {New String("-"c, 50)}")
                For Each kvp In v2Loader.PhaseTimings.OrderByDescending(Function(x) x.Value)
                    sb.AppendLine($"  {kvp.Key,-40} {kvp.Value,8}")
                Next
                sb.AppendLine()
            End If

            sb.AppendLine("=== End Benchmark ===")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Avg ms uses integer division, so 1000 ms over 3 iterations prints 333.
        ''' </summary>
        Private Shared Sub AppendRunLine(sb As System.Text.StringBuilder, r As RunResult)
            ' Avg ms is reported as 0 when no iteration ran.
            sb.AppendLine($"  {r.Label,-6} {r.TotalMs,10} {If(r.Iterations > 0, r.TotalMs \ r.Iterations, 0L),8} {r.GcGen0,9} {r.GcGen1,9} {r.GcGen2,9} {r.MemDeltaKB,14}")
        End Sub

        ''' <summary>
        ''' One stopwatch spans all iterations. It includes loader construction as well as
        ''' GetWareHouse.
        ''' </summary>
        Private Shared Function MeasureRun(label As String, iterations As Integer, factory As Func(Of DW.WareHouse)) As RunResult
            Dim result As New RunResult With {
                .Label = label,
                .Iterations = iterations
            }
            ' Settle GC before measuring
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            ' The second collection reclaims objects whose finalizers ran during the wait, so the
            ' baseline starts from a settled heap.
            System.GC.Collect()

            Dim gen0Before = System.GC.CollectionCount(0)
            Dim gen1Before = System.GC.CollectionCount(1)
            Dim gen2Before = System.GC.CollectionCount(2)
            ' False means no collection is forced, so the reading is taken as the heap currently
            ' stands.
            Dim memBefore = System.GC.GetTotalMemory(False)

            Dim sw = Stopwatch.StartNew()
            ' Each iteration replaces LastWareHouse, which leaves earlier warehouses unreferenced.
            ' Their collection may land inside the measured window.
            For i = 1 To iterations
                result.LastWareHouse = factory()
            Next
            sw.Stop()

            result.TotalMs = sw.ElapsedMilliseconds
            result.GcGen0 = System.GC.CollectionCount(0) - gen0Before
            result.GcGen1 = System.GC.CollectionCount(1) - gen1Before
            result.GcGen2 = System.GC.CollectionCount(2) - gen2Before
            ' The delta can be negative if a collection ran during the loop. The integer division
            ' by 1024 truncates toward zero.
            result.MemDeltaKB = CInt((System.GC.GetTotalMemory(False) - memBefore) \ 1024)
            Return result
        End Function

        ''' <summary>
        ''' Returns a one-line verdict, or a multi-line mismatch report. Any exception is turned
        ''' into a message string and not raised.
        ''' </summary>
        Private Shared Function CheckIntegrity(v1wh As DW.WareHouse, v2wh As DW.WareHouse) As String
            If v1wh Is Nothing AndAlso v2wh Is Nothing Then Return "Both results are Nothing"
            If v1wh Is Nothing Then Return "*** V1 result is Nothing ***"
            If v2wh Is Nothing Then Return "*** V2 result is Nothing ***"
            Try

                Dim sb As New System.Text.StringBuilder()
                ' Both warehouses are overwritten with the same fixed recalculation value so this
                ' field cannot cause a difference. This changes the objects passed in.
                v1wh.DataRecalculo = "01-01-2000 00:00:00"
                v2wh.DataRecalculo = "01-01-2000 00:00:00"
                Dim serializer = FilesDataWareHouse.DwhSerializer
                Dim serialize = Function(wh As DW.WareHouse) As String
                                    Using sw As New System.IO.StringWriter()
                                        serializer.Serialize(sw, wh)
                                        Return sw.ToString()
                                    End Using
                                End Function

                ' Canonicalize & compare
                Dim jsonV1 = serialize(v1wh)
                Dim cJsonV1 = CanonicalJson(jsonV1)
                Dim jsonV2 = serialize(v2wh)
                Dim cJsonV2 = CanonicalJson(jsonV2)

                ' The student and PDA counts in the message are taken from V1 only.
                Dim countV1 = If(v1wh.Students IsNot Nothing, v1wh.Students.Count, 0)
                Dim totalAulas = If(v1wh.ListaAulasPrevistasDadas IsNot Nothing, v1wh.ListaAulasPrevistasDadas.Count, 0)

                If cJsonV1 = cJsonV2 Then
                    Return $"IDENTICAL  ({cJsonV1.Length} chars, {countV1} students, {totalAulas} PDAs)"
                End If

                ' The scan is limited to the shorter string, so indexing never runs past either
                ' one.
                Dim len = Math.Min(cJsonV1.Length, cJsonV2.Length)
                Dim firstDiff As Integer = -1
                For idx = 0 To len - 1
                    If cJsonV1(idx) <> cJsonV2(idx) Then
                        firstDiff = idx
                        Exit For
                    End If
                Next
                Dim ctx As String
                If firstDiff >= 0 Then
                    ' The context window starts up to 60 characters before the difference and is
                    ' clipped to the shorter length. For example, a difference at 500 with len
                    ' 1000 shows characters 440–559, and a difference at 30 starts at 0.
                    Dim cStart = Math.Max(0, firstDiff - 60)
                    Dim cLen = Math.Min(120, len - cStart)
                    ctx = $"first diff at char {firstDiff} (canonical):{Environment.NewLine}" +
                              $"    v1='...{cJsonV1.Substring(cStart, cLen)}...'{Environment.NewLine}" +
                              $"    v2='...{cJsonV2.Substring(cStart, cLen)}...'"
                Else
                    ' No differing character within the common length means one string is a prefix
                    ' of the other.
                    ctx = $"lengths differ: v1={cJsonV1.Length}  v2={cJsonV2.Length}"
                End If
                sb.AppendLine($"  ({countV1} students, {totalAulas} PDAs — diff survives canonical sort)")
                sb.AppendLine($"  {ctx}")
                Return "*** MISMATCH ***" & Environment.NewLine & sb.ToString().TrimEnd()
            Catch ex As Exception
                Return $"*** ERROR during comparison: {ex.Message} ***"

            End Try
        End Function
        ''' <summary>
        ''' Parses the JSON, sorts its arrays in place, and re-emits it compactly, so whitespace and
        ''' array order do not affect the equality test.
        ''' </summary>
        Private Shared Function CanonicalJson(json As String) As String
            Dim token = Newtonsoft.Json.Linq.JToken.Parse(json)
            SortToken(token)
            Return token.ToString(Newtonsoft.Json.Formatting.None)
        End Function

        ''' <summary>
        ''' Recurses depth-first. Object property order is left as serialized, and scalar tokens are
        ''' untouched.
        ''' </summary>
        Private Shared Sub SortToken(token As Newtonsoft.Json.Linq.JToken)
            If token Is Nothing Then Return
            Select Case token.Type
                Case Newtonsoft.Json.Linq.JTokenType.Array
                    Dim arr = CType(token, Newtonsoft.Json.Linq.JArray)
                    For Each child In arr
                        SortToken(child)
                    Next
                    ' Children are sorted before their parent, so each compact string key is
                    ' already canonical. Ordinal ordering then treats each array as a multiset:
                    ' [3,1,2] and [2,3,1] both become [1,2,3].
                    Dim sorted = arr.OrderBy(Function(c) c.ToString(Newtonsoft.Json.Formatting.None), StringComparer.Ordinal).ToList()
                    arr.Clear()
                    For Each s In sorted
                        arr.Add(s)
                    Next
                ' Only property values are recursed into. The properties themselves are not
                ' reordered.
                Case Newtonsoft.Json.Linq.JTokenType.Object
                    Dim obj = CType(token, Newtonsoft.Json.Linq.JObject)
                    For Each prop In obj.Properties()
                        SortToken(prop.Value)
                    Next
            End Select
        End Sub

    End Class

End Namespace
