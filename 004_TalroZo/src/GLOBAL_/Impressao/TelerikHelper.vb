' Collects report output as a list of streams and combines it into one byte array. PDF pages are
' merged into a single document, while DOCX and XLS pages are packed into a zip archive with that
' extension on each entry. Reports are exported through AsBook before they are queued. Publish
' consumes the queue, so each instance serves one publish.
Imports System.IO
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting
Imports Telerik.Reporting

Namespace GLOBAL_.Impressao
    Public Class TelerikHelper

        ''' <summary>
        ''' Pending page streams in the order they were added. Publish sets this to Nothing, so any
        ''' later AddPage or Publish on the same instance would fail on the missing list.
        ''' </summary>
        Private pPages As List(Of Stream) = New List(Of Stream)

        Sub AddPage(page As Byte())
            ' Null or empty byte arrays are skipped here. The Stream overload queues whatever it
            ' gets and relies on Publish to drop nulls.
            If page Is Nothing Then Exit Sub
            If page.Length = 0 Then Exit Sub
            pPages.Add(New MemoryStream(page))
        End Sub

        Sub AddPage(page As Stream)
            pPages.Add(page)
        End Sub

        Sub AddPage(rpt As Report)
            AddPage(rpt, DownloadContentType.PDF)
        End Sub

        Sub AddPage(rpt As Report, format As DownloadContentType)
            AddPage(Export(rpt, format))
        End Sub

        Sub AddPages(rpts As IEnumerable(Of Report), format As DownloadContentType)
            For Each rpt In rpts
                AddPage(Export(rpt, format))
            Next
        End Sub

        Public Function Publish(rpt As Report) As Byte()
            Return Publish(rpt, DownloadContentType.PDF)
        End Function

        ''' <summary>
        ''' Queues the report behind any pages already added, then publishes everything in the given
        ''' format.
        ''' </summary>
        Public Function Publish(rpt As Report, format As DownloadContentType) As Byte()
            AddPage(rpt, format)
            Return Publish(format)
        End Function


        Public Function Publish() As Byte()
            Return Publish(DownloadContentType.PDF)
        End Function

        Public Function Publish(format As DownloadContentType) As Byte()

            Dim bytes As Byte() = Nothing

            ' Drops null streams that came in through AddPage(Stream). If nothing is left, Nothing
            ' is returned and the queue is kept.
            pPages.RemoveAll(Function(x) x Is Nothing)
            If pPages.Count = 0 Then Return Nothing

            ' Any format other than PDF, DOCX or XLS leaves bytes as Nothing, yet the queue is
            ' still cleared below.
            If format = DownloadContentType.PDF Then
                bytes = UtilService.JuntarVariosPDFsNumSo(pPages, False, False)
            ElseIf format = DownloadContentType.DOCX Then
                bytes = Zip.CompressStreamsToByteArray(pPages, ".docx")
            ElseIf format = DownloadContentType.XLS Then
                bytes = Zip.CompressStreamsToByteArray(pPages, ".xls")
            End If

            pPages = Nothing
            Return bytes
        End Function

        Public Function Export(rpt As Report, format As DownloadContentType) As Byte()
            Return rpt.AsBook.Export(format)
        End Function
    End Class
End Namespace
