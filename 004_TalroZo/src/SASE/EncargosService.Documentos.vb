Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsSASE

Namespace SASE
    Partial Public Class EncargosService

        ''' <summary>
        ''' The documents attached to the charge (DocumentosSaseEncargo of the images database), one entry
        ''' each, without their files.
        ''' </summary>
        Public Function GetListaDocumentosEncargoSemOAnexo(ByVal idEncargo As Integer) As List(Of DTODocumentosEncargo)
            Dim lista As New List(Of DTODocumentosEncargo)
            ' Only the key column is read, filtered on Fk_Encargo, so a charge with no documents
            ' gives an empty list.
            Dim dt As DataTable = InovarDal.DALIMAGENS.DB.Select(InovarDal.DALIMAGENS.DocumentosSaseEncargo.Pk_DocumentosSaseEncargoColumn) _
                .From(InovarDal.DALIMAGENS.DocumentosSaseEncargo.Schema) _
                .Where(InovarDal.DALIMAGENS.DocumentosSaseEncargo.Fk_EncargoColumn).IsEqualTo(idEncargo) _
                .ExecuteDataSet().Tables(0)
            ' The list gets one entry per matching row.
            For Each r As DataRow In dt.Rows
                lista.Add(New DTODocumentosEncargo())
            Next
            Return lista
        End Function

        ''' <summary>The keys of the documents attached to each of the charges, by charge; charges without any get no entry.</summary>
        Public Function GetListaAnexosCompromissos(ByVal idsEncargos As List(Of Integer)) As Dictionary(Of Integer, List(Of Integer))
            Dim dic As New Dictionary(Of Integer, List(Of Integer))
            ' A null or empty list returns the empty dictionary before any query, so no query with
            ' an empty IN list is run.
            If idsEncargos Is Nothing OrElse idsEncargos.Count = 0 Then Return dic
            ' This reads the images database, selecting just the document key and its charge key
            ' for every requested charge in one query.
            Dim dt As DataTable = InovarDal.DALIMAGENS.DB.Select(InovarDal.DALIMAGENS.DocumentosSaseEncargo.Pk_DocumentosSaseEncargoColumn, InovarDal.DALIMAGENS.DocumentosSaseEncargo.Fk_EncargoColumn) _
                .From(InovarDal.DALIMAGENS.DocumentosSaseEncargo.Schema) _
                .Where(InovarDal.DALIMAGENS.DocumentosSaseEncargo.Fk_EncargoColumn).In(idsEncargos) _
                .ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                Dim idEncargo As Integer = r.Try(InovarDal.DALIMAGENS.DocumentosSaseEncargo.Columns.Fk_Encargo, 0)
                ' The first row for a charge creates its list, and later rows append to it. For
                ' example, rows (10, 5), (11, 5) and (12, 7) as (document, charge) give {5: [10,
                ' 11], 7: [12]}.
                If Not dic.ContainsKey(idEncargo) Then dic(idEncargo) = New List(Of Integer)
                dic(idEncargo).Add(r.Try(InovarDal.DALIMAGENS.DocumentosSaseEncargo.Columns.Pk_DocumentosSaseEncargo, 0))
            Next
            Return dic
        End Function

        ''' <summary>The sectors' abbreviations by key; sectors without one get no entry.</summary>
        Public Function GetAbreviaturasSetores(ByVal idsSetores As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            ' The same early return as above applies when there are no sector keys.
            If idsSetores Is Nothing OrElse idsSetores.Count = 0 Then Return dic
            ' Unlike the document queries, this reads the SASE database's Sector table.
            Dim dt As DataTable = InovarDal.DALSASE.DB.Select(InovarDal.DALSASE.Sector.Pk_SectorColumn, InovarDal.DALSASE.Sector.AbreviaturaSectorColumn) _
                .From(InovarDal.DALSASE.Sector.Schema) _
                .Where(InovarDal.DALSASE.Sector.Pk_SectorColumn).In(idsSetores) _
                .ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                Dim abrev As String = r.Try(Of String)(InovarDal.DALSASE.Sector.Columns.AbreviaturaSector, "")
                ' Rows whose abbreviation comes back as "" are skipped. The indexer assignment
                ' overwrites rather than throws, so a repeated key keeps its last abbreviation.
                If abrev <> "" Then dic(r.Try(InovarDal.DALSASE.Sector.Columns.Pk_Sector, 0)) = abrev
            Next
            Return dic
        End Function

    End Class
End Namespace
