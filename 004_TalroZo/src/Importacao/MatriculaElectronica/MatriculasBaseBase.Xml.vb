Imports System.Xml

Namespace Importacao.MatriculaElectronica
    Partial Public Class MatriculasBaseBase

        ''' <summary>The portal's file (its root element, whose children are the Matricula nodes).</summary>
        Friend _doc As XmlElement
        ''' <summary>The spreadsheet of the import, with its code sheets ("Tipo anexos", ...).</summary>
        Friend xls As DataSet
        ''' <summary>The applications to import and what the portal adds to each, by integer enrolment id.</summary>
        Friend lIdMatricElec As Dictionary(Of Int32, DadosMatriculaImportar)
        ''' <summary>The same, by enrolment id text (the later layout).</summary>
        Friend lIdMatricElecStr As Dictionary(Of String, DadosMatriculaImportar)

        ''' <summary>Init with the import's spreadsheet.</summary>
        Sub Init(_xls As DataSet, _anoLetivo As Integer, pkAnoLetivo As Integer, _user As String, _ip As String, _escolaID As Int32, _ano As Int32, _userId As Int32)
            xls = _xls
            Init(_anoLetivo, pkAnoLetivo, _user, _ip, _escolaID, _ano, _userId)
        End Sub

        Sub InitXml(doc As XmlElement)
            _doc = doc
        End Sub

        ''' <summary>
        ''' The academic levels by the official code the portal sends (FormacaoAcademica): the identity's
        ''' level key, read from the MISI table of levels (FormacaoAcademica_MISI) by its CodFormacao.
        ''' </summary>
        Shared Function DaNivelAcad() As Dictionary(Of Int32, Int32)
            Dim d As New Dictionary(Of Int32, Int32)
            For Each f As InovarDal.DALMISI.FormacaoAcademica_Misi In New InovarDal.DALMISI.FormacaoAcademica_MisiCollection().Load().GetList()
                Dim codigo As Integer
                If Integer.TryParse(If(f.CodFormacao, "").Trim(), codigo) AndAlso Not d.ContainsKey(codigo) Then d(codigo) = f.Pk_FormacaoAcademica_Misi
            Next
            Return d
        End Function

        ''' <summary>
        ''' The academic levels by their designation, trimmed and in lower case, as the portal writes the
        ''' parents' levels; from the same table.
        ''' </summary>
        Shared Function DaNivelAcadDesignacao() As Dictionary(Of String, Int32)
            Dim d As New Dictionary(Of String, Int32)
            For Each f As InovarDal.DALMISI.FormacaoAcademica_Misi In New InovarDal.DALMISI.FormacaoAcademica_MisiCollection().Load().GetList()
                Dim nome As String = If(f.FormacaoAcademica, "").Trim().ToLower()
                If nome <> "" AndAlso Not d.ContainsKey(nome) Then d(nome) = f.Pk_FormacaoAcademica_Misi
            Next
            Return d
        End Function

        ''' <summary>The child element's yes/no as StringToBool reads it; Nothing when the element is missing or blank.</summary>
        Shared Function StringToBoolNullable(elmt As XmlElement, nome As String) As Boolean?
            If elmt Is Nothing Then Return Nothing
            Dim texto As String = TryGetInnerText(elmt(nome), "")
            If String.IsNullOrWhiteSpace(texto) Then Return Nothing
            Return StringToBool(texto)
        End Function

        Shared Function GetNullableBoolean(elmt As XmlElement, nome As String) As Boolean?
            Return StringToBoolNullable(elmt, nome)
        End Function

    End Class
End Namespace
