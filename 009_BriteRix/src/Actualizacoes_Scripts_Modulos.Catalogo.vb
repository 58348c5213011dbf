Imports SubSonic

Partial Public Class Actualizacoes_Scripts_Modulos

    ''' <summary>
    ''' The catalogue of curricular modules and their internal codes: TMP_ModuloCurricular
    ''' (PK_ModuloCurricular, CodigoInterno), created when missing and filled from
    ''' ModuloCurricular.csv (the pairs the code shows: module 1 is code 1, and the
    ''' modules whose CorrigeTextoModulo call gives both key and code); then every module of
    ''' C_ModuloCurricular still without an internal code takes the one its key has there.
    ''' </summary>
    Public Shared Sub GeraTabela_TMP_ModuloCurricular(ByVal NomeProvider As String)
        If Not Actualizacoes_Funcoes.VerificaExisteTabela("TMP_ModuloCurricular", NomeProvider) Then
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString,
                "CREATE TABLE [dbo].[TMP_ModuloCurricular] (PK_ModuloCurricular INT NOT NULL PRIMARY KEY, CodigoInterno INT NOT NULL)")
        End If
        DadosActualizacao.Insere(NomeProvider, "TMP_ModuloCurricular", DadosActualizacao.Le("ModuloCurricular.csv").Rows.Cast(Of DataRow)(), "PK_ModuloCurricular")
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString,
            "UPDATE M SET CodigoInterno = T.CodigoInterno FROM C_ModuloCurricular M INNER JOIN TMP_ModuloCurricular T ON T.PK_ModuloCurricular = M.PK_ModuloCurricular WHERE ISNULL(M.CodigoInterno, 0) = 0")
    End Sub

End Class

Partial Public Class Actualizacoes_Scripts

    ''' <summary>The module catalogue (Actualizacoes_Scripts_Modulos.GeraTabela_TMP_ModuloCurricular), which this class's check calls by its short name.</summary>
    Public Shared Sub GeraTabela_TMP_ModuloCurricular(ByVal NomeProvider As String)
        Actualizacoes_Scripts_Modulos.GeraTabela_TMP_ModuloCurricular(NomeProvider)
    End Sub

End Class
