Imports ManageExcel.PretyXLS2007
Imports ManageExcel, NPOI.SS.UserModel, PrettyXLSX = ManageExcel.PretyXLS2007
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data.DataTables
Imports MilaLia.Reporting
Imports MilaLia.Core.Extensions.Data
Imports i9.ExcelManager.PrettyXLSX.Spreadsheet
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Web.MVC.Models
Imports MilaLia.Core.Extensions.Numbers
Imports Newtonsoft.Json
Imports ServiceStack.Text
Imports System.IO
Imports System.Text
Imports MilaLia.Core.Extensions.Images
Imports System.Net
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public Module TalroZoExtensions

    <Runtime.CompilerServices.Extension>
    Public Function ToASCII(value As String) As String
        Dim ascii = ""

        ' The codes are joined with no separator, so "AB" gives "6566".
        ascii = String.Join(ascii, value.Select(Function(x) Convert.ToInt32(x)))

        Return ascii
    End Function

    ''' <summary>
    ''' Try get a object T from string that was serialized in Json
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function TryGetJsonListFromString(Of T)(str As String) As List(Of T)

        If String.IsNullOrWhiteSpace(str) Then Return New List(Of T)

        Try
            ' Any deserialization failure gives an empty list, the same result as blank input.
            Return ServiceStack.StringExtensions.FromJson(Of List(Of T))(str)
        Catch
            Return New List(Of T)
        End Try

    End Function

    'milaLia.CORE

    'avaliacoes
    ''' <summary>
    ''' Order by the column
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub OrderBy(ByRef dt As DataTable, column As String, asc As Boolean)
        ' The caller's variable is replaced by the new table from Sort(...).ToTable; other
        ' references to the old table keep the old order.
        dt = dt.Sort(column, asc).ToTable
        dt.AcceptChanges()
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function FirstLetterToUpper(str As String) As String

        If str Is Nothing Then Return Nothing

        If str.Length > 1 Then
            Return Char.ToUpper(str(0)) & str.Substring(1)
        End If

        Return str.ToUpper()

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddWhenNotExists(Of T)(list As List(Of T), item As T)
        If list.Contains(item) Then Exit Sub
        list.Add(item)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function ReplaceInvalidFileNameChars(fileName As String, Optional replacement As String = "") As String

        Dim c() As Char = IO.Path.GetInvalidFileNameChars
        For Each ci In c
            fileName = fileName.Replace(ci, replacement)
        Next

        Return fileName

    End Function


    'Funçao para criar Colunas com nome UNICO

    ''' <summary>
    ''' Add columns with UNIQUE name
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="cols"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Sub AddColumnsUniqueName(dt As DataTable, cols As IEnumerable(Of String))
        Dim cnames As New List(Of String)

        For Each c In cols
            ' Duplicates get trailing spaces until unique: "A", "A", "A" become "A", "A " and "A
            ' ". Uniqueness is checked only among cols, not against columns already in dt.
            cnames.Add(GetUniqueColumnName(c, cnames))
        Next

        For Each c In cnames
            dt.Columns.Add(New DataColumn(c))
        Next
    End Sub

    Private Function GetUniqueColumnName(col As String, cols As IEnumerable(Of String)) As String
        Dim nn = col
        Do While cols.Contains(nn)
            nn &= " "
        Loop
        Return nn
    End Function


    ''' <summary>
    ''' If startIndex is greater than the length of the string that is being processed then an
    ''' empty string is returned. Otherwise the subsection of the string from the start index
    ''' to either the end of the string or until the specified length is returned.
    ''' </summary>
    ''' <param name="value">The string that is being processed.</param>
    ''' <param name="startIndex">The start index of the substring.</param>
    ''' <param name="length">The required length of the substring.</param>
    ''' <returns>A string.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function SafeSubstring(value As String, startIndex As Integer, length As Integer) As String
        If String.IsNullOrEmpty(value) Then
            Return String.Empty
        End If

        ' length is capped at what remains after startIndex and a negative length becomes 0;
        ' a startIndex past the end gives an empty string. "abc" with 0 and 10 gives "abc".
        If startIndex > value.Length Then Return String.Empty
        Dim l As Integer = Math.Min(length, value.Length - startIndex)
        If l < 0 Then l = 0
        Return value.Substring(startIndex, l)
    End Function

    ''' <summary>
    ''' Ensures that the string, when used in a CSV cell (, replaced by " -")
    ''' </summary>
    ''' <param name="str">The string that is being processed</param>
    ''' <param name="commaReplacer"></param>
    ''' <returns>String</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function StringToCSVCell(str As String, Optional commaReplacer As String = " -") As String
        If String.IsNullOrWhiteSpace(str) Then Return str

        ' Quotes, CR and LF each become one space, so CRLF turns into two spaces; "a,b" gives "a
        ' -b". Blank input, Nothing included, comes back unchanged.
        Return str.Replace(",", commaReplacer).Replace(Chr(34), " ").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function


    ''' <summary>
    ''' Sums the elements of a TimeSpan Sequence.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function SumTimeSpans(Of TSource)(ByVal source As IEnumerable(Of TSource), ByVal selector As Func(Of TSource, TimeSpan)) As TimeSpan
        ' An empty source gives TimeSpan.Zero; a total beyond TimeSpan.MaxValue throws
        ' OverflowException.
        Return source.Select(selector) _
                     .Aggregate(TimeSpan.Zero, Function(t1, t2) t1 + t2)
    End Function

    ''' <summary>
    ''' Adds the specified parameter to the Query String.
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="paramName">Name of the parameter to add.</param>
    ''' <param name="paramValue">Value of the parameter to add.</param>
    ''' <returns>Url with added parameter.</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddOrUpdateParameter(ByVal url As Uri, paramName As String, paramValue As String) As Uri

        Dim dic As New Dictionary(Of String, String)
        dic(paramName) = paramValue

        Return url.AddOrUpdateParameters(dic)

    End Function


    ''' <summary>
    ''' Adds the specified parameters to the Query String.
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="params">Dictionary of <paramref name="paramName" /> and  <paramref name="paramValue" />.</param>
    ''' <returns>Url with added parameters.</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddOrUpdateParameters(ByVal url As Uri, params As Dictionary(Of String, String)) As Uri

        Dim uriBuilder = New UriBuilder(url)
        ' ParseQueryString drops the leading "?" that UriBuilder.Query carries. Existing keys are
        ' overwritten and all others kept.
        Dim parameters = System.Web.HttpUtility.ParseQueryString(uriBuilder.Query)
        For Each kvp In params
            parameters(kvp.Key) = kvp.Value
        Next

        uriBuilder.Query = parameters.ToString()

        Return uriBuilder.Uri
    End Function


    ''' <summary>
    ''' Try get the first BI number (like Passaport) from the national citizen card number
    ''' </summary>
    ''' <param name="numCC"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Por omissão, o número do cartão de cidadão tem: 8 números para o BI + 1 numero de controlo + 3 letras de controlo
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function TryGetBIFromCC(numCC As String) As String

        'remove spaces
        numCC = numCC.Replace(" ", "")

        ' Example: "12345678 9 ZZ1" loses its spaces to "123456789ZZ1" (12 characters) and returns
        ' "12345678". Shorter input comes back without spaces but otherwise unchanged.
        If String.IsNullOrEmpty(numCC) Then Return numCC

        'if it has at least 12 chars, we assume is a Citizen Card number and remove the last 4 control chars
        Return If(numCC.Length >= 12, numCC.Substring(0, numCC.Length - 4), numCC)
    End Function


    'MILALIA.CORE.WEB

    ''' <summary>
    ''' Gets the last row.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLastRow(ByRef dt As DataTable) As DataRow
        ' The table must have at least one row; an empty table makes the index -1 and throws.
        Return dt.Rows(dt.Rows.Count - 1)
    End Function

    ''' <summary>
    ''' Checks if the datatable has at least one row.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HasRows(dt As DataTable) As Boolean
        If dt Is Nothing Then Return False
        Return dt.Rows.Count > 0
    End Function


    ''' <summary>
    ''' Check if is between the specifyed range
    ''' </summary>
    ''' <param name="doubleVal">the number</param>
    ''' <param name="min">min value to check range</param>
    ''' <param name="max">max value to check range</param>
    ''' <returns>if the number is between the values</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsBetween(doubleVal As Double, min As Double, max As Double) As Boolean
        ' Both bounds are inclusive.
        Return (doubleVal >= min) AndAlso (doubleVal <= max)
    End Function
    ''' <summary>
    ''' Check if is between the specifyed range
    ''' </summary>
    ''' <param name="int">the number</param>
    ''' <param name="min">min value to check range</param>
    ''' <param name="max">max value to check range</param>
    ''' <returns>if the number is between the values</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsBetween(int As Integer, min As Double, max As Double) As Boolean
        ' The integer is compared against Double bounds, so IsBetween(5, 4.5, 5.5) is True.
        Return (int >= min) AndAlso (int <= max)
    End Function

    ''' <summary>
    ''' Try resolve the value of a col on the first row of enumeration, return ifCant if colls is not a valid col of datables
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="dr"></param>
    ''' <param name="column"></param>
    ''' <param name="ifCant"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function TryFirstCell(Of T)(dr As IEnumerable(Of DataRow), column As String, ifCant As T) As T
        If dr.Count = 0 Then Return ifCant
        Dim r = dr.First
        If Not r.Table.Columns.Contains(column) OrElse r.IsNull(column) Then Return ifCant
        Return CType(r(column), T)
    End Function


    ''' <summary>
    ''' Find a string (find) and replaces for another string (replacement)
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="replacement"></param>
    ''' <param name="find"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ReplaceMany(str As String, replacement As String, ParamArray find() As String) As String
        ChangeToChar(str, replacement, find)
        Return str
    End Function

    ''' <summary>
    ''' Find a string (find) and replaces for another string (replacement)
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="replacement"></param>
    ''' <param name="find"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub ChangeToChar(ByRef str As String, replacement As String, ParamArray find() As String)
        For Each f In find
            ' Replacements run in the order of find, each on the previous result, and are
            ' case-sensitive: "abc" with replacement "b" and find "a", "bb" gives "bc".
            str = Replace(str, f, replacement)
        Next
    End Sub

    ''' <summary>
    ''' Gets the end of day.
    ''' </summary>
    ''' <remarks> i.e. 9/28/2012  11:59:59.999 PM</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function EndOfDay(source As DateTime) As DateTime
        ' AddDays(1) would throw on the last day DateTime supports, so that day returns source
        ' unchanged instead of its last tick.
        If source.Date = DateTime.MaxValue.Date Then Return source
        ' This is the last tick of the day, 23:59:59.9999999, with source's Kind.
        Return source.Date.AddDays(1).AddTicks(-1)
    End Function

    ''' <summary>
    ''' Gets the start of day (00:00:00.000, or Midnight, on the same day this DateTime).
    ''' </summary>
    ''' <remarks>  i.e. 9/28/2012  12:00:00.000 AM, September 28, 2012 12:00 AM</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function StartOfDay(source As Date) As Date
        Return source.Date
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToStringPeriodo(periodo As Integer, Optional intercalar As Boolean = False) As String
        ' Trim removes the trailing space left when intercalar is False.
        Return "{0}.º {1} {2}".FormatWith(periodo, "Período", If(intercalar, "Intercalar", "")).Trim()
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToStringAnoLectivo(ByVal anoLectivo As Integer, Optional mostraDoisDigitosAnoLectivoFinal As Boolean = True, Optional anoLectivoFinal As Integer = 0) As String

        Dim out As String
        If anoLectivoFinal > 0 Then
            out = anoLectivoFinal.ToString
        ElseIf anoLectivo < Integer.MaxValue Then
            ' The MaxValue guard avoids the OverflowException that anoLectivo + 1 raises at
            ' Integer.MaxValue; in that case the start year is repeated.
            out = (anoLectivo + 1).ToString
        Else
            out = anoLectivo
        End If

        If mostraDoisDigitosAnoLectivoFinal AndAlso Len(out) >= 2 Then
            ' Examples: 2023 gives "2023/24"; with mostraDoisDigitosAnoLectivoFinal False it gives
            ' "2023/2024"; with anoLectivoFinal 2025 it gives "2023/25". A one-digit end year is
            ' kept whole.
            out = Right(out, 2)
        End If

        Return anoLectivo.ToString & "/" & out
    End Function

    ''' <summary>
    ''' Add minutes to date. get hollidays from: https://en.wikipedia.org/wiki/List_of_holidays_by_country
    ''' </summary>
    ''' <param name="value">date</param>
    ''' <param name="minutes">minutes to add</param>
    ''' <param name="onlyWorkDays">includes weekends</param>
    ''' <param name="hollidays">Holliday Date Collection ok optional</param>
    ''' <returns>value + minutes date</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function AddMinutes(value As DateTime, minutes As Integer,
                        onlyWorkDays As Boolean, hollidays As Dictionary(Of DateTime, String)) As DateTime
        ' With onlyWorkDays False, holidays are ignored and calendar minutes are added.
        If onlyWorkDays = False Then Return value.AddMinutes(minutes)
        Return AddWorkMinutes(value, minutes, hollidays)
    End Function

    ''' <summary>
    ''' Add minutes to date. get hollidays from: https://en.wikipedia.org/wiki/List_of_holidays_by_country
    ''' </summary>
    ''' <param name="value">date</param>
    ''' <param name="minutes">number of work minutes to add</param>
    ''' <param name="hollidays">Holliday Date Collection ok optional</param>
    ''' <remarks></remarks>
    Public Function AddWorkMinutes(ByVal value As DateTime, ByVal minutes As Integer, hollidays As Dictionary(Of DateTime, String)) As DateTime
        Dim result As DateTime = value

        If minutes = 0 Then Return result

        ' save the sign of the working days to add, so we know going forward or backwards in time
        Dim sign As Integer = If(minutes < 0, -1, 1)

        ' Whole days and the remainder are split with truncation toward zero, and Mod keeps the
        ' sign of minutes. So 3000 minutes give 2 work days plus 120 minutes, and -3000 give -2
        ' work days and -120 minutes.
        Dim minutesInDays As Double = minutes / 1440
        Dim remainingMinutes As Integer = minutes Mod 1440

        ' first manage jump full days
        result = AddWorkDays(result, CInt(Fix(minutesInDays)), hollidays)

        ' then easily add required minutes
        result = result.AddMinutes(remainingMinutes)

        ' manage eventual arrival on a non work day, jumping to the next work day
        If result.Day <> value.Day AndAlso IsWorkday(result, hollidays) = False Then
            ' Only a change of day-of-month triggers this, so a result on the same calendar day as
            ' value is kept even if that day is not a work day. The shift is one work day in the
            ' direction of minutes and keeps the time: landing on Saturday 01:00 going forward
            ' gives Monday 01:00.
            result = AddWorkDays(result, sign, hollidays)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Add days to date. get hollidays from: https://en.wikipedia.org/wiki/List_of_holidays_by_country
    ''' </summary>
    ''' <param name="value">date</param>
    ''' <param name="workingDays">days to add</param>
    ''' <param name="onlyWorkDays">includes weekends</param>
    ''' <param name="hollidays">Holliday Date Collection ok optional</param>
    ''' <returns>value + workingDays date</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function AddWorkDays(value As DateTime, workingDays As Integer,
                        onlyWorkDays As Boolean, hollidays As Dictionary(Of DateTime, String)) As DateTime
        If onlyWorkDays = False Then Return value.AddDays(workingDays)
        Return AddWorkDays(value, workingDays, hollidays)
    End Function

    ''' <summary>
    ''' Add days to date. get hollidays from: https://en.wikipedia.org/wiki/List_of_holidays_by_country
    ''' </summary>
    ''' <param name="value">date</param>
    ''' <param name="workingDays">work days to add</param>
    ''' <param name="hollidays">Holliday Date Collection ok optional</param>
    ''' <returns>date</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function AddWorkDays(value As DateTime, workingDays As Integer, hollidays As Dictionary(Of DateTime, String)) As DateTime
        ' save the sign of the working days to add, so we know going forward or backwards in time
        Dim sign As Integer = If(workingDays < 0, -1, 1)
        ' The start day is never counted. The loop steps one calendar day at a time, counts only
        ' work days and keeps the time of day. Friday plus 1 gives Monday, Saturday plus 1 gives
        ' Monday, and Friday minus 1 gives Thursday. Zero returns value as is, even on a weekend.
        Dim result As DateTime = value

        ' iterate over the amount of workingDays required
        Do While workingDays <> 0

            ' goes to next step (back or forward in time)
            result = result.AddDays(sign)

            ' add or substract the workingDays only if is not a weekend
            If IsWorkday(result, hollidays) = True Then workingDays -= sign

        Loop

        Return result
    End Function

    ''' <summary>
    ''' Checks if is a work date
    ''' </summary>
    ''' <param name="value">date</param>
    ''' <param name="hollidays">Holliday Date Collection ok optional</param>
    ''' <returns>boolean</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsWorkday(value As DateTime, hollidays As Dictionary(Of DateTime, String)) As Boolean
        ' is a hollidays
        ' if is not weekday
        If hollidays IsNot Nothing AndAlso hollidays.ContainsKey(value.Date) = True Then
            ' Holidays are looked up by value.Date, so keys must be midnight values; a key with a
            ' time part never matches. Nothing means only weekends are excluded.
            Return False
        End If

        Return IsWeekday(value.DayOfWeek)
    End Function

    ''' <summary>
    ''' Check if is Monday to Friday
    ''' </summary>
    ''' <param name="d">Day of Week</param>
    ''' <returns>boolean</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsWeekday(d As DayOfWeek) As Boolean
        Return Not {DayOfWeek.Sunday, DayOfWeek.Saturday}.Contains(d)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function AsByteArray(ByRef stream As System.IO.Stream) As Byte()
        ' Length must be available, so the stream must support seeking; above Int32.MaxValue bytes
        ' Convert.ToInt32 throws OverflowException.
        Dim nFileLen As Integer = Convert.ToInt32(stream.Length)
        ' The bound is the last index, so the array holds exactly nFileLen bytes; an empty stream
        ' gives an empty array.
        Dim bytesImageArray(nFileLen - 1) As Byte
        stream.Position = 0
        Dim offset As Integer = 0
        Do While offset < nFileLen
            Dim n = stream.Read(bytesImageArray, offset, nFileLen - offset)
            If n = 0 Then Exit Do
            offset += n
        Loop
        Return bytesImageArray
    End Function

#Region "Extension Method DB"

    <Runtime.CompilerServices.Extension()>
    Public Function FromXML(Of T As {SubSonic.ActiveRecord(Of T), New})(table As SubSonic.ActiveRecord(Of T), xml As String) As T
        Return DirectCast(table.NewFromXML(xml), T)
    End Function

#End Region

#Region "Extension Nullification"

    <System.Runtime.CompilerServices.Extension>
    Public Function UnNullifyString(val As String) As String
        Return If(val Is Nothing, "", Trim(val))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IfZeroReturnEmpty(val As String) As String
        ' Only a trimmed "0" counts as zero: " 0 " gives "", while "00" comes back as is.
        If String.IsNullOrWhiteSpace(val) OrElse Trim(val) = "0" Then
            Return ""
        Else
            Return Trim(val)
        End If
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IfZeroReturnEmpty(val As Integer) As String
        Return If(val = 0, "", val)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function IfZeroReturnEmpty(val As Double) As String
        ' -0.0 equals 0 and also gives ""; other values are converted with the current culture.
        Return If(val = 0, "", val)
    End Function

#End Region

#Region "[Cell Edition]"

    Public Sub AddColumn(Of T)(ByRef dt As DataTable, columnName As String, value As T)
        ' The column is typed T and every existing row receives value; an empty table gets only
        ' the column. A name already in the table makes Columns.Add throw.
        dt.Columns.Add(columnName, GetType(T))
        dt.AcceptChanges()
        Call SetValue(dt, columnName, value)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub ColumnsAsReadOnly(ByRef dt As DataTable, Optional [readOnly] As Boolean = True)
        For Each col In dt.ColumnNames
            ' While True, writing to existing rows through SetValue or SetValues throws, so call
            ' this with False first.
            dt.Columns(col).ReadOnly = [readOnly]
        Next
        dt.AcceptChanges()
    End Sub

#Region "Cell Edition"

    <Runtime.CompilerServices.Extension()>
    Public Sub SetValue(ByRef dt As DataTable, column As String, value As Object)
        If dt Is Nothing Then Exit Sub

        For Each r As DataRow In dt.Rows
            ' The column must exist and be writable; the DataRow indexer throws for an unknown
            ' name, and a read-only column throws as well.
            r(column) = value
        Next

        ' AcceptChanges marks every row Unchanged, so these edits no longer show in GetChanges or
        ' to a data adapter. Any earlier pending changes in the table are committed too.
        dt.AcceptChanges()
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetValues(ByRef dt As DataTable, column As String, value As IEnumerable(Of Object))
        If dt Is Nothing Then Exit Sub

        'add column if not exists
        If dt.ColumnNames.Contains(column) = False Then
            ' A missing column is always created as String, whatever the values are.
            dt.Columns.Add(column, GetType(String))
            dt.AcceptChanges()
        End If

        ' Values map to rows by position. With 2 rows and 3 values, rows 0 and 1 are updated and a
        ' new row holding only this column is appended; rows past the last value are left
        ' untouched. value(x) is ElementAtOrDefault, so each access walks the sequence from its
        ' start.
        For x = 0 To value.Count - 1

            If dt.Rows.Count > x Then
                dt.Rows(x)(column) = value(x)
            Else
                Dim r = dt.NewRow
                r(column) = value(x)
                dt.Rows.Add(r)
            End If

        Next
        dt.AcceptChanges()
    End Sub

#End Region

#End Region

#Region "Ext Stuff"

    ''' <summary>
    ''' Contains is case senstive
    ''' </summary>
    ''' <param name="itens"></param>
    ''' <param name="item"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ContainsToLower(itens As IEnumerable(Of String), item As String) As Boolean
        ' Both sides are lowered under the current culture, so case is ignored; a Nothing element
        ' or item throws.
        Return itens.Any(Function(x) x.ToLower = item.ToLower)
    End Function

    ''' <summary>
    ''' Copies the list into a new list (the items themselves are not cloned)
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="list"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Clone(Of T)(list As List(Of T)) As List(Of T)
        ' Only the list is new; reference-type items are shared with the source.
        Return New List(Of T)(list.ToArray())
    End Function


    ''' <summary>
    ''' Return a string value if no be 0 size, eemplty, spaces or if is null
    ''' </summary>
    ''' <param name="value">the string value to be checked</param>
    ''' <param name="ifEmpty">the return value if the string is empty (not character and null)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function FillEmpty(value As String, Optional ifEmpty As String = "--") As String
        If value Is Nothing Then Return ifEmpty
        If value.Trim = "" Then Return ifEmpty
        ' A non-blank value is returned untrimmed.
        Return value
    End Function

    ''' <summary>
    ''' Method to generate Simple HTML Tables from data table
    ''' </summary>
    ''' <param name="dt">The datatables to generate</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToHTML(dt As DataTable, Optional borderPx As Integer = 0) As String

        Dim sb As New StringBuilder()

        'table start.
        sb.AppendLine("<table border='{0}'>".FormatWith(borderPx))

        'add the header row.
        sb.Append("<tr>")
        For Each column As DataColumn In dt.Columns
            sb.AppendFormat("<td>{0}</td>", column.ColumnName)
        Next
        sb.AppendLine("</tr>")

        'add the rows.
        For Each row As DataRow In dt.Rows
            sb.Append("<tr>")
            For Each column As DataColumn In dt.Columns
                Dim value As Object = row(column.ColumnName)
                Dim cell = "&nbsp;"

                If Not value Is DBNull.Value Then
                    ' DBNull shows as a non-breaking space so the cell keeps its border; an empty
                    ' string still gives an empty cell.
                    cell = value.ToString()
                End If

                sb.AppendFormat("<td>{0}</td>", cell)
            Next
            sb.AppendLine("</tr>")
        Next

        'table end.
        sb.AppendLine("</table>")

        Return sb.ToString()
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function SelectToDT(datatable As DataTable, selection As String) As DataTable

        Dim dt As New DataTable

        'build the datatable with all cols form datable
        For Each col As DataColumn In datatable.Columns
            ' Only names and data types are copied; keys, constraints, expressions and default
            ' values are not.
            dt.Columns.Add(col.ColumnName, col.DataType)
        Next
        dt.AcceptChanges()

        'add to dt the rows that be selected
        For Each r In datatable.Select(selection)
            ' ImportRow matches columns by name. An empty selection string selects every row, and
            ' a malformed filter throws.
            dt.ImportRow(r)
        Next
        dt.AcceptChanges()

        Return dt
    End Function

    ''' <summary>
    ''' Sums the values of the column
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="column"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function ColumnSum(dt As DataTable, column As String) As Integer
        Dim count = 0
        ' A missing column gives 0 instead of throwing.
        If dt.ColumnNames.Contains(column) = False Then Return count

        For Each r As DataRow In dt.Rows
            count += r.Try(column, 0)
        Next
        Return count
    End Function

#End Region

#Region "More Enumerations Methods"

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMax(source As IEnumerable(Of Integer), Optional ifCant As Integer = 0) As Integer
        Return If((source Is Nothing OrElse source.Count() = 0), ifCant, source.Max())
    End Function


    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMax(Of T)(source As IEnumerable(Of T), ifCant As T) As T
        Return If((source Is Nothing OrElse source.Count() = 0), ifCant, source.Max())
    End Function


    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMin(Of T)(source As IEnumerable(Of T), ifCant As T) As T
        Return If((source Is Nothing OrElse source.Count() = 0), ifCant, source.Min())
    End Function

#End Region

#Region "EnumsToStr"

    ''' <summary>
    ''' Get the name of the Enum value
    ''' </summary>
    ''' <typeparam name="T">The custom Enum</typeparam>
    ''' <param name="app"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetName(Of T)(app As T) As String
        ' Returns Nothing for a value with no named member; T must be an Enum type or Enum.GetName
        ' throws.
        Return System.Enum.GetName(GetType(T), app)
    End Function

#End Region

#Region "ExtractProperties"

    ''' <summary>
    ''' Extract public property of the obj
    ''' </summary>
    ''' <typeparam name="T">the type object</typeparam>
    ''' <param name="obj">the obj</param>
    ''' <returns>dict of prop, proterty name, proterty info value</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ExtractProps(Of T)(obj As T) As Dictionary(Of String, System.Reflection.PropertyInfo)

        ' GetType reads the runtime type, so a derived object's properties are included, not just
        ' those of T.
        Dim props = obj.[GetType]().GetProperties()

        Dim out = props.
            ToDictionary(Function(k) k.Name,
                         Function(v) v)

        Return out

    End Function

#End Region

#Region "Reporting"

    ''' <summary>
    ''' Tries export to PDF, Doc2007, XLS 97, no_export.
    ''' </summary>
    ''' <remarks>
    '''Obs: Cannot create years of thechnical debt in every project, you need's to consolidate the module progressively...
    '''Specially in your presentation layer. Something like this is acceptable for a deal with called: "Lets get it alife..." :(
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Export(rpt As Telerik.Reporting.ReportBook, format As DownloadContentType) As Byte()
        Dim report_raw As Byte() = {}
        ' An empty book or an unlisted format gives an empty array, not Nothing.
        If rpt.Reports.Count = 0 Then
            Return report_raw
        ElseIf format = DownloadContentType.PDF Then
            Return rpt.ToPDF
        ElseIf format = DownloadContentType.WORD2007 Then
            Return rpt.ToWord2007
        ElseIf format = DownloadContentType.EXCEL97 Then
            Return rpt.ToExcel97(False)
        Else
            Return report_raw
        End If
    End Function

    ''' <summary>
    ''' Tries export to PDF, Doc2007, XLS 97, no_export.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Export(rpt As Telerik.Reporting.IReportDocument, format As DownloadContentType) As Byte()
        Dim report_raw As Byte() = {}
        If rpt.Reports.Count = 0 Then
            Return report_raw
        ElseIf format = DownloadContentType.PDF Then
            Return rpt.ToPDF
        ElseIf format = DownloadContentType.WORD2007 Then
            Return rpt.ToWord2007
        ElseIf format = DownloadContentType.EXCEL97 Then
            Return rpt.ToExcel97(False)
        Else
            Return report_raw
        End If
    End Function

#End Region


    ''' <summary>
    ''' Get stack of items
    ''' </summary>
    ''' <typeparam name="T">Item Type</typeparam>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function ToStack(Of T)(values As IEnumerable(Of T)) As Stack(Of T)
        Dim stack As New Stack(Of T)()
        ' Pushing from the last item to the first leaves the first item on top, so popping returns
        ' the original order: {1, 2, 3} pops as 1, 2, 3.
        For i = (values.Count() - 1) To 0 Step -1
            stack.Push(values(i))
        Next
        Return stack
    End Function

    ''' <summary>
    ''' Get stack values and remove them from stack.
    ''' </summary>
    ''' <typeparam name="T">The type of the item</typeparam>
    ''' <param name="stack">the stack of items</param>
    ''' <param name="length">how many items must be taked</param>
    ''' <returns></returns>
    Public Function Pop(Of T)(ByRef stack As Stack(Of T), Optional length As Integer = 1) As IEnumerable(Of T)
        Dim ret As New List(Of T)
        For i = 1 To length
            ' Stops early on an empty stack, so fewer than length items may come back.
            If stack.Count = 0 Then Exit For
            ret.Add(stack.Pop)
        Next
        Return ret
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function TryGetIndex(Of T As New)(values As IEnumerable(Of T), index As Integer) As T
        ' Nothing, an empty sequence or an index past the end each return a fresh New T.
        If values Is Nothing Then Return New T
        If values.Count = 0 Then Return New T
        If values.Count - 1 < index Then Return New T
        ' A negative index passes the checks above. values(index) is ElementAtOrDefault, so it
        ' yields the type's default (Nothing for a class) rather than New T.
        Return values(index)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function EscapeToHTML(text As String) As String
        ' Only CR+LF pairs become "<br />"; a lone CR or LF stays as it is.
        Return text.Replace(vbNewLine, "<br />")
    End Function

    ''' <summary>
    ''' Codifica o HTML repondo caracteres especias como o "<"
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToHTML(text As String) As String
        Return WebUtility.HtmlEncode(text)
    End Function

    ''' <summary>
    ''' Prevents the XSS for user inputs, onlye allow some characters
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <returns></returns>
    ''' <remarks>this can be useful for bootstrap tooltips...</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function ToSafeHtml(txt As String) As String

        If txt.NullOrWhiteSpace Then Return ""

        Dim replacements As New List(Of Tuple(Of String, String))
        ' Order matters: "&" must be replaced first, or the "&" inside "&lt;" and "&gt;" would
        ' turn into "&amp;lt;" and "&amp;gt;". Line breaks become "<br />" only after "<" and ">"
        ' are escaped, so the tag survives. Example: "a<b & c" gives "a&lt;b &amp; c".
        replacements.Add(New Tuple(Of String, String)("&", "&amp;"))
        replacements.Add(New Tuple(Of String, String)("<", "&lt;"))
        replacements.Add(New Tuple(Of String, String)(">", "&gt;"))
        replacements.Add(New Tuple(Of String, String)(Chr(34), "&quot;"))
        replacements.Add(New Tuple(Of String, String)("'", "&#39;"))
        replacements.Add(New Tuple(Of String, String)(vbNewLine, "<br />"))
        ' Braces are doubled, so the text reads correctly only after a String.Format-style pass
        ' turns "{{" back into "{". Written out directly, it shows both braces.
        replacements.Add(New Tuple(Of String, String)("{", "{{"))
        replacements.Add(New Tuple(Of String, String)("}", "}}"))

        For Each t In replacements
            txt = Replace(txt, t.Item1, t.Item2)
        Next

        Return txt

    End Function

#Region "ZIP"

    ''' <summary>
    ''' Reads the first entry of the zip file (byte) and returns it as string
    ''' </summary>
    ''' <param name="source"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ZipToString(source As Byte()) As String
        If source Is Nothing Then Return ""

        Dim out As String
        Using reader = Ionic.Zip.ZipFile.Read(New MemoryStream(source))
            Dim entry = reader.FirstOrDefault
            Using es = New MemoryStream
                entry.Extract(es)
                ' Extract leaves the stream at its end; without rewinding, ReadToEnd returns an
                ' empty string.
                es.Position = 0 'reset to original position of the readed stream

                Using s = New StreamReader(es)
                    out = s.ReadToEnd
                End Using

            End Using
        End Using

        Return out
    End Function

    ''' <summary>
    ''' Reads the first entry of the zip file (byte) and allow to use the reader to get data
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="source"></param>
    ''' <param name="reader">function to deserialize the stream reader to T</param>
    ''' <returns></returns>
    ''' <remarks>Example of reader function: (function(r As StreamReader) Utility.FromXML(Of List(Of Secretaria))(r.ReadToEnd)</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function ZipToReader(Of T)(source As Byte(), reader As System.Func(Of System.IO.StreamReader, T)) As T

        If source Is Nothing Then Return Nothing

        Using ms As New MemoryStream(source)
            Using zis As New Ionic.Zip.ZipInputStream(ms)
                Dim e = zis.GetNextEntry

                If e Is Nothing Then Return Nothing

                'The 5th argument [leaveOpen=true] keeps the zipInputStream open when the reader is closed
                Using r As New StreamReader(zis, Encoding.UTF8, True, 65536, True)
                    ' The reader function must finish reading before it returns, because the entry
                    ' stream is disposed when the Using blocks exit. Encoding detection is on, so
                    ' a byte-order mark in the entry overrides UTF-8.
                    Return reader.Invoke(r)
                End Using
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Converts object to zip (bytes)
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="source"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ObjectToZip(Of T)(source As T, entryName As String) As Byte()

        Using ms As New MemoryStream
            Using zip As New Ionic.Zip.ZipFile
                ' DotNetZip calls this delegate while Save runs, not when the entry is added, so
                ' source is serialized at Save time. The writer uses leaveOpen True because the
                ' entry stream belongs to DotNetZip, which keeps using it after the delegate
                ' returns.
                zip.AddEntry(entryName, Sub(name As String, stream As Stream)
                                            Using swriter As New StreamWriter(stream, Encoding.UTF8, 65536, True)
                                                ServiceStack.Text.JsonSerializer.SerializeToWriter(source, swriter)
                                            End Using
                                        End Sub)

                zip.Save(ms)
            End Using

            Return ms.ToArray
        End Using

    End Function

    ''' <summary>
    ''' Converts object to zip (bytes)
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="source"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ObjectToZip_Newton(Of T)(source As T, entryName As String, serializer As Newtonsoft.Json.JsonSerializer) As Byte()

        Using ms As New MemoryStream
            Using zip As New Ionic.Zip.ZipFile
                zip.AddEntry(entryName, Sub(name As String, stream As Stream)
                                            Using swriter As New StreamWriter(stream, Encoding.UTF8, 65536, True)
                                                serializer.Serialize(swriter, source)
                                            End Using
                                        End Sub)

                zip.Save(ms)
            End Using

            Return ms.ToArray
        End Using

    End Function

    ''' <summary>
    ''' Converts zip to object using newton, the object must be serialized using newton version
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="source"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ZipToReader_Newton(Of T)(source As Byte(), serializer As Newtonsoft.Json.JsonSerializer) As T

        ' For a value type T, Nothing gives the type's default value.
        If source Is Nothing Then Return Nothing

        Using ms As New MemoryStream(source)
            Using zis As New Ionic.Zip.ZipInputStream(ms)
                Dim e = zis.GetNextEntry

                If e Is Nothing Then Return Nothing

                'The 5th argument [leaveOpen=true] keeps the zipInputStream open when the reader is closed
                Using sReader As New StreamReader(zis, Encoding.UTF8, True, 65536, True)

                    Using jReader As New JsonTextReader(sReader)
                        ' Disposing JsonTextReader closes sReader, and sReader's leaveOpen keeps
                        ' zis open for its own Using. The entry is deserialized straight from the
                        ' stream, not read into a string first. The serializer settings should
                        ' match the ones given to ObjectToZip_Newton.
                        Return serializer.Deserialize(Of T)(jReader)
                    End Using
                End Using
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Converts string to a zip file (bytes)
    ''' </summary>
    ''' <param name="source"></param>
    ''' <param name="entryName"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function StringToZip(source As String, entryName As String) As Byte()
        Return StringToZip(source, entryName, Encoding.UTF8)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function StringToZip(source As String, entryName As String, enconding As Encoding) As Byte()

        Using zip As New Ionic.Zip.ZipFile
            Using ms As New MemoryStream
                zip.AddEntry(entryName, source, enconding)
                zip.Save(ms)

                Return ms.ToArray
            End Using
        End Using

    End Function

#End Region


    ''' <summary>
    ''' Try resize image if any dimension is given and returns the info data 
    ''' </summary>
    ''' <param name="image">the image data</param>
    ''' <param name="width">if have, width max value</param>
    ''' <returns>resized image</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function TryResizeImage(image As Byte(), width As Integer) As Byte()
        ' JPEG is always used, so a resized PNG loses its transparency.
        Return TryResizeImage(image, width, 0, Drawing.Imaging.ImageFormat.Jpeg)
    End Function
    ''' <summary>
    ''' Try resize image if any dimension is given and returns the info data 
    ''' </summary>
    ''' <param name="image">the image data</param>
    ''' <param name="height">if have, height max value</param>
    ''' <returns>resized image</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function TryResizeImageH(image As Byte(), height As Integer) As Byte()
        Return TryResizeImage(image, 0, height, ImageFormat.Jpeg)
    End Function

    ''' <summary>
    ''' Try fix the rotation on image
    ''' </summary>
    ''' <param name="info"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub TrySetCorrectImageRotation(info As System.Drawing.Image)

        ' 274 is the EXIF Orientation tag. Only the values below are handled; any other value
        ' matches no case and leaves the image as is.
        Const Prop As Integer = 274
        Const Normal As Integer = 1
        Const Rotate270 As Integer = 8
        Const Rotate180 As Integer = 3
        Const Rotate90 As Integer = 6

        If info.PropertyIdList.Contains(Prop) Then
            'Try fix images readed from non-windows (protrait) devices (normally iphones)
            Dim orientation As Integer = info.GetPropertyItem(274).Value(0)

            Select Case orientation
                Case Normal
                    Exit Sub
                Case Rotate270
                    info.RotateFlip(RotateFlipType.Rotate270FlipNone)
                Case Rotate180
                    info.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case Rotate90
                    info.RotateFlip(RotateFlipType.Rotate90FlipNone)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Try resize image if any dimension is given and returns the info data 
    ''' </summary>
    ''' <param name="image">the image data</param>
    ''' <returns>resized image</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function TryResizeImage(image As Byte(), width As Integer, height As Integer) As Byte()
        ' PNG stays PNG; every other format is written as JPEG.
        Dim format As Drawing.Imaging.ImageFormat =
            If(GetImageFormat(image) = MyImageFormat.PNG, ImageFormat.Png, ImageFormat.Jpeg)
        Return TryResizeImage(image:=image, width:=width, height:=height, format:=format)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function TryResizeImage(image As Byte(), width As Integer, height As Integer, format As ImageFormat) As Byte()
        If image Is Nothing OrElse image.Length = 0 Then Return image
        Try

            Using ms As New MemoryStream(image)

                ' GDI+ needs the source stream open for the life of the image, so info is used
                ' only inside this Using.
                Using info = Drawing.Image.FromStream(ms)
                    'fix rotation
                    TrySetCorrectImageRotation(info)

                    ' A limit of 0 means no limit on that side. If no set limit is exceeded, the input
                    ' bytes are returned as given, so the rotation applied to info reaches the output
                    ' only through ResizeAs.
                    If (width > 0 AndAlso info.Width > width) OrElse
                        (height > 0 AndAlso info.Height > height) Then
                        image = info.ResizeAs(format, width, height)
                    End If
                End Using
            End Using

        Catch
            ' Any failure, including bytes that are not an image, yields Nothing rather than the
            ' input.
            image = Nothing
        End Try

        Return image
    End Function

    ''' <summary>
    ''' Downsize the imagem if bigger for the max size
    ''' </summary>
    ''' <param name="image">the image data</param>
    ''' <param name="maxWidth"><example>500</example></param>
    ''' <param name="maxHeight"><example>300</example></param>
    ''' <returns>resized image</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DownsizeTo(image As Byte(), Optional maxWidth As Integer = 0, Optional maxHeight As Integer = 0) As Byte()
        If image Is Nothing OrElse image.Length = 0 Then Return image
        Try

            Using ms As New MemoryStream(image)

                Using info = Drawing.Image.FromStream(ms)

                    image = info.DownsizeTo(maxWidth, maxHeight)
                End Using

            End Using

        Catch
            image = Nothing
        End Try
        Return image
    End Function

    ''' <summary>
    ''' Downsize the imagem if bigger for the max size
    ''' </summary>
    ''' <param name="image">the image data</param>
    ''' <param name="maxWidth"><example>500</example></param>
    ''' <param name="maxHeight"><example>300</example></param>
    ''' <returns>resized image</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DownsizeTo(image As System.Drawing.Image, Optional maxWidth As Integer = 0, Optional maxHeight As Integer = 0) As Byte()
        If IsNothing(image) OrElse image.Size = New Size(0, 0) Then Return Nothing

        'set maxWidth/Height as current values (do not resize the width or height)
        If maxWidth <= 0 Then maxWidth = image.Width
        ' A limit of 0 or less becomes the current size, so that side never triggers a resize.
        If maxHeight <= 0 Then maxHeight = image.Height

        'do resize (Case, image MUST BE DOWN-SIZED only if exceed of both dimensions)
        Dim res As Byte()
        ' When both sides exceed, height is reduced first and the width is then checked on the
        ' resized image, since that step may already bring it under maxWidth.
        If image.Width > maxWidth AndAlso image.Height > maxHeight Then
            'Down size to max height (because is the most important part of vertical documento)
            res = image.ResizeAs(height:=maxHeight)
            'set image as the resized image by max height
            image = res.ToImage

            'Get the width from the resized image, if is bigger than maxwidth, downsize to maxWidth
            If image.Width > maxWidth Then
                res = image.ResizeAs(width:=maxWidth)
            End If
            image.Dispose()
        ElseIf image.Height > maxHeight Then
            res = image.ResizeAs(height:=maxHeight)
        ElseIf image.Width > maxWidth Then
            res = image.ResizeAs(width:=maxWidth)
        Else
            ' Even with nothing to reduce, the output comes from ResizeAs, never the input bytes.
            res = image.ResizeAs(0, 0)
        End If

        Return res
    End Function

    ''' <summary>
    ''' Check if bytes array is a valid image
    ''' </summary>
    ''' <param name="image">the image data as bytes array</param>
    ''' <returns>boolean</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsValidImage(image As Byte()) As Boolean
        Dim format = GetImageFormat(image)

        ' Two checks: GetImageFormat must recognise the data, and GDI+ must also decode it.
        If format = MyImageFormat.Not_Defined Then Return False

        Try
            Using ms = New System.IO.MemoryStream(image)
                Using img = System.Drawing.Image.FromStream(ms)
                End Using
            End Using

        Catch : Return False
        End Try

        Return True
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function HasItems(Of T)(ienumerable As IEnumerable(Of T)) As Boolean
        Return Not IsNothing(ienumerable) AndAlso ienumerable.Any
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function HasItems(Of T)(ienumerable As IEnumerable(Of T), predicate As Func(Of T, Boolean)) As Boolean
        Return Not IsNothing(ienumerable) AndAlso ienumerable.Any(predicate)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function AddTime(data As DateTime, hora As String) As DateTime
        If String.IsNullOrWhiteSpace(hora) Then Return data

        'get sepator
        'normaliza
        Dim indexPonto = hora.IndexOf(":"c) ' padrão
        ' IndexOf gives -1 without ":" and 0 for a leading ":"; both are rejected.
        If indexPonto <= 0 OrElse indexPonto > hora.Length Then Return data

        Dim ponto = hora(indexPonto)
        Dim t = hora.Split(ponto)
        Dim h, m As Integer
        ' Only the first two parts count: "10:30:15" sets 10:30 and ignores the seconds, while
        ' "10:" has an empty minute and returns data unchanged.
        If Integer.TryParse(t(0), h) = False OrElse Integer.TryParse(t(1), m) = False OrElse Between(h, 0, 23) = False OrElse Between(m, 0, 59) = False Then Return data

        ' Seconds become 0 and Kind becomes Unspecified, whatever data had.
        Return New DateTime(data.Year, data.Month, data.Day, h, m, 0)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToInt_RoundedToNextValue(value As Double) As Integer
        Dim out As Integer = 0
        ' Midpoints round away from zero: 2.5 gives 3, -2.5 gives -3, 2.4 gives 2. The value goes
        ' through its string form, so anything outside the Integer range, NaN or an infinity fails
        ' to parse and gives 0.
        Integer.TryParse(Math.Round(value, MidpointRounding.AwayFromZero).ToString, out)
        Return out
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetRange(startDate As Date, endDate As Date) As List(Of Date)
        'get range
        Dim range As New List(Of Date)
        Dim day = startDate
        ' Both ends are included and the start's time of day is kept on every step. A start later
        ' in the day than an end on the same date, or an end before the start, gives an empty
        ' list.
        Do Until day > endDate
            range.Add(day)
            day = day.AddDays(1)
        Loop

        Return range
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub Clean(ByRef list As List(Of System.IO.Stream))
        For Each l In list
            l.Close()
            l.Dispose()
        Next
        ' The list is emptied only after every stream is closed.
        list.Clear()
    End Sub

#Region "String Compare"

    ''' <summary>
    ''' Comapare strings if contains ANY texto word must as dividida por space
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="toCompare"></param>
    ''' <param name="splitter">Default " "</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ContainsAny(value As String, toCompare As String, Optional splitter As String = " ") As Boolean
        If String.IsNullOrEmpty(value) OrElse
           String.IsNullOrEmpty(toCompare) Then Return False

        ' Consecutive separators leave empty items, and ContainsTexto never matches an empty item.
        Return value.ContainsAny(toCompare.Split(splitter).ToList)
    End Function
    ''' <summary>
    ''' Comapare strings if contains ANY texto word item from list
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="toCompare"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ContainsAny(value As String, toCompare As List(Of String)) As Boolean
        If String.IsNullOrEmpty(value) _
            OrElse toCompare Is Nothing _
            OrElse Not toCompare.Any Then Return False

        For Each c In toCompare
            If value.ContainsTexto(c) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Comapare strings if contains ALL texto words must as dividida por space
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="toCompare"></param>
    ''' <param name="splitter">Default " "</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ContainsAll(value As String, toCompare As String, Optional splitter As String = " ") As Boolean
        If String.IsNullOrEmpty(value) OrElse
           String.IsNullOrEmpty(toCompare) Then Return False

        Return value.ContainsAll(toCompare.Split(splitter).ToList)
    End Function
    ''' <summary>
    ''' Comapare strings if contains ALL texto words item from list
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="toCompare"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ContainsAll(value As String, toCompare As List(Of String)) As Boolean
        If String.IsNullOrEmpty(value) _
            OrElse toCompare Is Nothing _
            OrElse Not toCompare.Any Then Return False

        For Each c In toCompare
            If Not value.ContainsTexto(c) Then Return False
        Next
        Return True
    End Function


    ''' <summary>
    ''' Compares string if contains Item from list
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="toCompare"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ContainsTexto(value As String, toCompare As List(Of String)) As Boolean
        If String.IsNullOrEmpty(value) _
           OrElse toCompare Is Nothing _
           OrElse Not toCompare.Any Then Return False

        For Each l In toCompare
            If value.ContainsTexto(l) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Case unsensitive compare
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="toCompare"></param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function ContainsTexto(value As String, toCompare As String) As Boolean
        If String.IsNullOrEmpty(value) OrElse
            String.IsNullOrEmpty(toCompare) Then Return False

        Dim orderCulture = System.Globalization.CultureInfo.InvariantCulture.CompareInfo
        ' Invariant culture with IgnoreCase and IgnoreNonSpace ignores case and accents, so
        ' "Período" contains "periodo".
        Return orderCulture.IndexOf(value, toCompare, (System.Globalization.CompareOptions.IgnoreCase Or System.Globalization.CompareOptions.IgnoreNonSpace)) >= 0
    End Function

#End Region

    <System.Runtime.CompilerServices.Extension()>
    Public Function ExportToNewByteXLSXArrayExcel(dt As DataTable) As Byte()
        If dt Is Nothing Then Return Nothing

        Using xlsx As New PrettyXLSX()

            xlsx.CreatSingleShet("Shet1")

            Dim colsHeader As New List(Of Cell)

            'Create the table def column name
            For Each col As DataColumn In dt.Columns
                colsHeader.Add(New Cell(col.ColumnName, 1, 64S, HorizontalAlignment.Center))
            Next

            ' The header row goes first, then one row per DataRow in table order.
            xlsx.AddRow(colsHeader.ToArray(), 12, 0)

            ' Create the table def column data
            For Each row As DataRow In dt.Rows

                Dim rowCells As New List(Of Cell)
                For Each col As DataColumn In dt.Columns
                    rowCells.Add(New Cell(row.Try(col.ColumnName), 1, 64S, HorizontalAlignment.Left))
                Next

                xlsx.AddRow(rowCells.ToArray(), 12, 0)
            Next

            Return xlsx.AsByteArray

        End Using

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function SafeTrim(value As String) As String
        If String.IsNullOrEmpty(value) Then Return String.Empty

        Return value.Trim()
    End Function

    ''' <summary>
    ''' Get one dictionary who join both equal key dictionaries
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <typeparam name="TValue"></typeparam>
    ''' <param name="dic"></param>
    ''' <param name="dics"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Union(Of TKey, TValue)(ByVal dic As Dictionary(Of TKey, TValue), ByVal ParamArray dics() As Dictionary(Of TKey, TValue)) As Dictionary(Of TKey, TValue)
        Dim out As New Dictionary(Of TKey, TValue)

        For Each d In dics
            For Each kpv In d
                out(kpv.Key) = kpv.Value
            Next
        Next

        ' dic is copied last, so its values win on a shared key, and among dics a later dictionary
        ' wins. Example: dic {a:1} with dics {a:2, b:3} gives {a:1, b:3}. The result uses the
        ' default key comparer, not dic's.
        For Each kpv In dic
            out(kpv.Key) = kpv.Value
        Next

        Return out
    End Function

    ''' <summary>
    ''' Create a list of string by text limite based on PUNTUATIONS MARKS (.!?) RULES
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="charsCountLimitForEachItem">the max size of chars for one string</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Function MidToList(text As String, charsCountLimitForEachItem As Integer) As List(Of String)
        Dim count = text.Length

        If count <= charsCountLimitForEachItem Then
            Return {text}.ToList
        End If

        'Determine quantos segmentos serão necessários
        Dim qtdSegmentos = Math.Ceiling(count / charsCountLimitForEachItem)

        '---=== Válido apenas para esta aplicação ===---
        Dim pontuacoes As Char() = {"!"c, "?"c, "."c}
        Dim ultimoIndex As Integer = 0
        Dim sections As New List(Of String)
        Do
            'Extraí o pedaço de texto com o tamanho máximo que será suportado
            Dim j = TryMid(text, ultimoIndex + 1, charsCountLimitForEachItem)
            ' An empty or whitespace-only chunk ends the loop, so trailing whitespace never
            ' becomes a section.
            If String.IsNullOrWhiteSpace(j) Then Exit Do

            'Obter o index da última ocorrencia de uma pontuação
            Dim l = j.LastIndexOfAny(pontuacoes)

            ' With no punctuation mark in the chunk, the whole chunk is taken and may cut a word.
            If l <> -1 Then
                'Extrai mais longa string possível sem cortar a última palavra de um objeto
                'A sua partição se dará até à ultima pontuação
                Dim texto = TryMid(j, 1, l + 1)
                'Adiciona texto à lista
                sections.Add(texto)
                'Define o início da próxima consulta do texto (contempla o indicador de pontuação)
                ultimoIndex += texto.Length
            Else
                'Caso não exista pontuação dentro do espaço máximo elegível
                'Adiciona-se o texto máximo possível
                sections.Add(j)
                'Define o início da próxima consulta do texto (contempla o indicador de pontuação)
                ultimoIndex += j.Length
            End If
        Loop

        Return sections

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function TryMid(str As String, start As Integer, lenght As Integer) As String
        If start < 1 Then Return ""
        ' The length is checked against the whole string, not what remains after start. When Mid
        ' runs past the end it returns the shorter tail, so TryMid("abcdef", 5, 4) gives "ef".
        If lenght > str.Length Then Return ""
        Return Mid(str, start, lenght)
    End Function

    ''' <summary>
    ''' Divida uma tabela em vários datatables com "chunck size" linhas
    ''' </summary>
    ''' <param name="table">The table to divide.</param>
    ''' <param name="chunkSize">Number of rows in a chunk.</param>
    ''' <returns>A series of new datatables, each with at most 'chunkSize' rows.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Iterator Function Chunkify(table As DataTable, chunkSize As Integer) As IEnumerable(Of DataTable)

        Dim i = 0
        ' chunkSize must be at least 1; with 0, i never advances and the iterator never ends. 25
        ' rows with chunkSize 10 give chunks of 10, 10 and 5.
        While i < table.Rows.Count

            'Clone table schema
            Dim j = table.Clone()

            For Each row As DataRow In table.Select().Skip(i).Take(chunkSize)
                j.ImportRow(row)
            Next

            i = i + chunkSize

            ' Chunks are built one per request, so changes to table between requests show up in
            ' later chunks.
            Yield j

        End While

    End Function


End Module
