' Updates the code and number of the curricular module found by its internal code, then copies the
' new number onto that module's distribution rows. This happens only when no module already has
' that exact internal code, code and number.
Imports SubSonic

Partial Public Class Actualizacoes_Funcoes2

    Public Shared Sub RectificaCodigoOrdemModulo(ByVal NomeProvider As String, ByVal IDCodigoInterno As Integer, ByVal CodigoModulo As String, ByVal NumeroModulo As Integer)
        Dim DS As Data.DataSet
        Dim strQuery As String = ""
        Dim StrSQL As String
        ' Single quotes in CodigoModulo are doubled so that the value stays inside its SQL string
        ' literal.
        strQuery = "SELECT PK_ModuloCurricular FROM C_ModuloCurricular WHERE (CodigoInterno = " & CType(IDCodigoInterno, String) & ") AND (Codigo = '" & Replace(CodigoModulo, "'", "''") & "') AND (Numero = " & CType(NumeroModulo, String) & ") GROUP BY PK_ModuloCurricular"
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, strQuery)
        ' If a row already matches all three values, nothing is written.
        If DS.Tables(0).Rows.Count = 0 Then
            StrSQL = "UPDATE C_ModuloCurricular SET Codigo = '" & Replace(CodigoModulo, "'", "''") & "', Numero = " & CType(NumeroModulo, String) & " WHERE (CodigoInterno = " & CType(IDCodigoInterno, String) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
            ' The module ID is looked up again through DaIDModuloPeloCodigoInterno, so the
            ' distribution rows of that module get the same number as the update above.
            StrSQL = "UPDATE M_DistribuicaoModulo SET Numero = " & CType(NumeroModulo, String) & " WHERE (FK_ModuloCurricular = " & CType(DaIDModuloPeloCodigoInterno(IDCodigoInterno), String) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, StrSQL)
        End If
    End Sub

End Class
