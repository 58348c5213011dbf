' Helpers that turn .NET values into Crystal Reports formula text, and that map the application's
' download content types to Crystal export formats. ToCrystal builds a quoted Crystal string
' literal. The SetFormula overloads write a value into a named formula field of a report, writing
' Boolean, integer and decimal values as literals and sending every other type through ToCrystal.
' Each SetFormula appears once for ReportClass and once for ReportDocument with matching bodies,
' except that only the generic ReportDocument overload returns early when the report is Nothing.
Imports MilaLia.Core.Extensions

Namespace CrystalReportsExtensions
    Public Module CrystalReportsExtensions

#Region "Crystal Reports Utilities"
        ''' <summary>
        ''' Generates a string following the Crystal Reports requirements convention for string literals.
        ''' Takes into consideration special characters to escape.
        ''' </summary>
        ''' <param name="text">The text to convert to crystal reports format.</param>
        ''' <returns>A string with the text as is, delimited by single quote marks (') and with special characters escaped.</returns>
        Public Function ToCrystal(ByVal text As String) As String
            ' Null and empty text both yield an empty Crystal literal, which is two single quotes.
            If String.IsNullOrEmpty(text) Then Return "''"
            ' Each special character is closed out of the literal and spliced back in with chr().
            ' For example, It's becomes It' + chr(39) + 's, so the function returns 'It' + chr(39)
            ' + 's'. The single quote must be replaced first, because the later replacements
            ' insert single quotes that a later single-quote pass would escape again.
            Dim newText = text.Replace("'", "' + chr(39) + '").Replace("""", "' + chr(34) + '").Replace(vbCr, "' + chr(13) + '").Replace(vbLf, "' + chr(10) + '")
            Return "'" & newText & "'"
        End Function

        ''' <summary>
        ''' Maps the four supported download types to their Crystal export formats; any other value
        ''' throws, and the message includes the type's GetDescription text.
        ''' </summary>
        Public Function ToCrystalFormat(ByVal format As MilaLia.Core.Shared.DownloadContentType) As CrystalDecisions.Shared.ExportFormatType
            Select Case format
                Case MilaLia.Core.Shared.DownloadContentType.PDF
                    Return CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                Case MilaLia.Core.Shared.DownloadContentType.Excel
                    Return CrystalDecisions.Shared.ExportFormatType.Excel
                Case MilaLia.Core.Shared.DownloadContentType.Word
                    Return CrystalDecisions.Shared.ExportFormatType.WordForWindows
                Case MilaLia.Core.Shared.DownloadContentType.Rtf
                    Return CrystalDecisions.Shared.ExportFormatType.RichText
                Case Else
                    Throw New Exception("Invalid format for Crystal Reports: " & format.GetDescription)
            End Select
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetFormula(rpt As CrystalDecisions.CrystalReports.Engine.ReportClass, ByVal formulaField As String, ByVal value As Boolean)
            ' The value is written as the lower-case Crystal keyword true or false.
            rpt.DataDefinition.FormulaFields(formulaField).Text = If(value, "true", "false")
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetFormula(rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal formulaField As String, ByVal value As Boolean)
            rpt.DataDefinition.FormulaFields(formulaField).Text = If(value, "true", "false")
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetFormula(rpt As CrystalDecisions.CrystalReports.Engine.ReportClass, ByVal formulaField As String, ByVal value As Integer)
            rpt.DataDefinition.FormulaFields(formulaField).Text = value.ToString
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetFormula(rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal formulaField As String, ByVal value As Integer)
            rpt.DataDefinition.FormulaFields(formulaField).Text = value.ToString
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetFormula(rpt As CrystalDecisions.CrystalReports.Engine.ReportClass, ByVal formulaField As String, ByVal value As Decimal)
            ' Decimal.ToString follows the current culture, so a comma decimal separator is
            ' changed to the dot that Crystal numeric literals use, e.g. 12,5 becomes 12.5.
            Dim strValue = value.ToString.Replace(",", ".")
            rpt.DataDefinition.FormulaFields(formulaField).Text = strValue
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetFormula(rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal formulaField As String, ByVal value As Decimal)
            Dim strValue = value.ToString.Replace(",", ".")
            rpt.DataDefinition.FormulaFields(formulaField).Text = strValue
        End Sub

        ''' <summary>
        ''' Overload resolution picks the Boolean, Integer and Decimal overloads for those types.
        ''' Any other value, such as a String or Date, comes here and is written as a quoted string
        ''' literal, and Nothing becomes ''.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetFormula(Of T)(rpt As CrystalDecisions.CrystalReports.Engine.ReportClass, ByVal formulaField As String, ByVal value As T)
            Dim strValue = If(value Is Nothing, "", value.ToString)
            rpt.DataDefinition.FormulaFields(formulaField).Text = ToCrystal(strValue)
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetFormula(Of T)(rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal formulaField As String, ByVal value As T)

            ' Only this overload accepts a missing report: it returns without writing anything.
            If rpt Is Nothing Then
                Return
            End If

            Dim strValue = If(value Is Nothing, "", value.ToString)
            rpt.DataDefinition.FormulaFields(formulaField).Text = ToCrystal(strValue)
        End Sub


#End Region

    End Module
End Namespace
