Imports System.Runtime.CompilerServices
Partial Public Module TalroZoExtensions
   <Extension()> Public Function [Select](Of T)(ByVal data As IEnumerable, ByVal fieldname As String) As IEnumerable(Of T)
      Dim prop As Reflection.PropertyInfo = data.GetType().GetGenericArguments()(0).GetProperty(fieldname)
      Return From r As T In data Select prop.GetValue(r, Nothing)
   End Function

   <Extension()> Public Sub Remove(Of T)(ByRef array As T(), toRemove As T)
      array = array.Where(Function(x) Not x.Equals(toRemove)).ToArray()
   End Sub

   <Extension()>
   Public Iterator Function SplitIntoChunks(table As DataTable,
                                   chunkSize As Int32) As IEnumerable(Of DataTable)
      Dim i As Integer


      For i = 0 To table.Rows.Count - 1 Step chunkSize
         Dim Chunk = table.Clone()
         For Each Row In (From rws In table.Select Skip i Take chunkSize)
            Chunk.ImportRow(Row)
         Next
         Yield Chunk
      Next
   End Function
End Module
