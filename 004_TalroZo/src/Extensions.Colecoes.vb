Imports System.Runtime.CompilerServices
Partial Public Module TalroZoExtensions
   ''' <summary>
   ''' Each element's property named fieldname is found by reflection on that element's own runtime
   ''' type, so a mixed collection works as long as every element has a property with that name; the
   ''' value is then converted to T with CType.
   ''' </summary>
   <Extension()> Public Function [Select](Of T)(ByVal data As IEnumerable, ByVal fieldname As String) As IEnumerable(Of T)
      Return From r As Object In data
             Let prop As Reflection.PropertyInfo = r.GetType().GetProperty(fieldname)
             Select CType(prop.GetValue(r, Nothing), T)
   End Function

   <Extension()> Public Sub Remove(Of T)(ByRef array As T(), toRemove As T)
      ' The array is replaced by a filtered copy, so every element equal to toRemove goes, not
      ' just the first; Object.Equals lets a Nothing toRemove match Nothing elements.
      array = array.Where(Function(x) Not Object.Equals(x, toRemove)).ToArray()
   End Sub

   <Extension()>
   Public Iterator Function SplitIntoChunks(table As DataTable,
                                   chunkSize As Int32) As IEnumerable(Of DataTable)
      Dim i As Integer


      ' chunkSize must be positive. The row offset grows by chunkSize each pass, so 10 rows with
      ' chunkSize 4 give chunks starting at rows 0, 4 and 8 and holding 4, 4 and 2 rows; an empty
      ' table yields no chunks.
      For i = 0 To table.Rows.Count - 1 Step chunkSize
         Dim Chunk = table.Clone()
         ' The rows are enumerated again for each chunk, skipping the rows already taken.
         For Each Row In (From rws In table.Select Skip i Take chunkSize)
            Chunk.ImportRow(Row)
         Next
         Yield Chunk
      Next
   End Function
End Module
