' Lists the documents a student may currently open and returns one document's file.
' GetDocumentosAluno merges the student's own documents with the class documents from the given
' application. Both lists use the same publication rule that ValidateCanGetDocumento checks again
' when GetDocumento loads a file. The DocTurma flag in each DocInfo tells GetDocumento which table
' the Id belongs to.
Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace Consulta
    Public Class DocumentosService

        Public Class DocInfo
            Public Property Nome As String

            Public Property Id As Integer
            Public Property DocTurma As Boolean

        End Class

        Public Class DocFile

            Public Property Nome As String
            Public Property File As Byte()

        End Class


        Public Shared Function GetDocumentosAluno(ByVal idAluno As Integer, ByVal idTurma As Integer, ByVal aplicacao As MilaLia.Core.Shared.AppItem) As List(Of DocInfo)
            Dim list As New List(Of DocInfo)()

            ' The aliases Id and Nome match DocInfo properties so ToTypedList can fill them. A
            ' document is listed while Publicar is non-zero and PublicarAte is empty or today or
            ' later.
            With DALIMAGENS.DocumentosAluno.DB.Select(DALIMAGENS.DocumentosAluno.Columns.Pk_DocumentoAluno & " Id", DALIMAGENS.DocumentosAluno.Columns.Assunto & " Nome").From(DALIMAGENS.DocumentosAluno.Schema).
                Where(DALIMAGENS.DocumentosAluno.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALIMAGENS.DocumentosAluno.Columns.Publicar).IsNotEqualTo(0).
                AndExpression(DALIMAGENS.DocumentosAluno.Columns.PublicarAte).IsNull().Or(DALIMAGENS.DocumentosAluno.Columns.PublicarAte).IsGreaterThanOrEqualTo(Now.Date).
                CloseExpression
                list.AddRange(.ExecuteDataSet().Tables(0).ToTypedList(Of DocInfo))
            End With

            ' The constant DocTurma column marks class rows as True. Personal rows keep the
            ' default False, which is how GetDocumento later picks the table.
            With DALIMAGENS.DocumentosTurma.DB.Select(DALIMAGENS.DocumentosTurma.Columns.Pk_DocumentosTurma & " Id", DALIMAGENS.DocumentosTurma.Columns.Assunto & " Nome", "cast(1 as bit) as DocTurma").From(DALIMAGENS.DocumentosTurma.Schema).
                Where(DALIMAGENS.DocumentosTurma.Columns.Fk_Turma).IsEqualTo(idTurma).And(DALIMAGENS.DocumentosTurma.Columns.AplicacaoOrigem).IsEqualTo(aplicacao).And(DALIMAGENS.DocumentosTurma.Columns.Publicar).IsNotEqualTo(0).
                AndExpression(DALIMAGENS.DocumentosTurma.Columns.PublicarAte).IsNull().Or(DALIMAGENS.DocumentosTurma.Columns.PublicarAte).IsGreaterThanOrEqualTo(Now.Date).
                CloseExpression
                list.AddRange(.ExecuteDataSet().Tables(0).ToTypedList(Of DocInfo))
            End With

            Return list
        End Function

        Public Shared Function GetDocumento(ByVal id As Integer, ByVal docTurma As Boolean) As DocFile

            If docTurma Then

                Dim doc As New DALIMAGENS.DocumentosTurma(id)
                If ValidateCanGetDocumento(doc.IsNew, doc.Publicar, doc.PublicarAteHasValue, doc.PublicarAte) Then Return New DocFile With {.Nome = doc.NomeFicheiro, .File = doc.Documento}

            Else

                Dim doc As New DALIMAGENS.DocumentosAluno(id)
                If ValidateCanGetDocumento(doc.IsNew, doc.Publicar, doc.PublicarAteHasValue, doc.PublicarAte) Then Return New DocFile With {.Nome = doc.NomeFicheiro, .File = doc.Documento}

            End If

            ' When the record is missing or no longer published, an empty name and a zero-length
            ' byte array are returned instead of Nothing.
            Dim docRes As New DocFile()
            docRes.Nome = ""
            docRes.File = New Byte(-1) {}
            Return docRes
        End Function

        Private Shared Function ValidateCanGetDocumento(ByVal isNewRegisto As Boolean, ByVal publicar As Boolean, ByVal publicarAteHasValue As Boolean, ByVal publicarAte As Date) As Boolean
            ' Example: with PublicarAte yesterday the date test fails even when publicar is True.
            ' With no PublicarAte, only the publicar flag decides.
            If isNewRegisto Then Return False
            Return publicar AndAlso (Not publicarAteHasValue OrElse publicarAte.Date >= Today)
        End Function
    End Class
End Namespace
