Imports InovarDal

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' The postal codes (MISI's T_CODIGOS_POSTAIS, by PK_Codigo_Postal) that the given staff
        ''' records point at through ID_CodPostal; each code once, none for an empty list.
        ''' </summary>
        Public Function DaListaCodigosPostaisPelaListaPessoal(ByVal ListaPessoal As DALPESSOAL.PessoalCollection) As List(Of DALMISI.T_Codigos_Postai)
            Dim LIds As New List(Of Integer)
            For Each P As DALPESSOAL.Pessoal In ListaPessoal
                If P.Id_CodPostalHasValue AndAlso Not LIds.Contains(P.Id_CodPostal) Then LIds.Add(P.Id_CodPostal)
            Next
            Dim L As New List(Of DALMISI.T_Codigos_Postai)
            ' The IN list goes in blocks of 1000 ids, as the MISI export's postal code lookup does.
            For i As Integer = 0 To LIds.Count - 1 Step 1000
                L.AddRange(DALMISI.DB.Select().From(DALMISI.T_Codigos_Postai.Schema) _
                           .Where(DALMISI.T_Codigos_Postai.Columns.Pk_Codigo_Postal).In(LIds.GetRange(i, Math.Min(1000, LIds.Count - i))) _
                           .ExecuteAsCollection(Of DALMISI.T_Codigos_PostaiCollection)())
            Next
            Return L
        End Function

    End Class
End Namespace
