Imports System.Data.SqlClient
Imports System.Resources
Imports SubSonic
Imports System.Security.Cryptography
Imports BriteRix.Actualizacoes_Funcoes

Partial Public Class Actualizacoes_Scripts_Modulos


    ''Cada SubRotina é responsável por verificar se o respectivo Script foi executado. Caso se verifique que o
    ''Script tenha um output correcto então ele é desnecessário de executar e por isso sai da Sub-Rotina
    ''sem executar nada mas caso o Script tenha um Output incorrecto então ele tem que ser executado.
    ''Podem também numa sub-rotina chamar outra sub-rotina caso esse código tenha que ser reutilizado
    ''poupando o trabalho de estar a duplicar código


    Public Shared Sub VerificaScriptCriarTabelaTMP_ModuloCurricularCorreuBem(NomeProvider As String)
        Dim UltimaVersao As New DAL.ModuloCurricular(1)

        ' A CodigoInterno of 0 is treated as no record with key 1, so the table is rebuilt
        ' only then; once a record exists the whole routine is skipped.
        If UltimaVersao.CodigoInterno = 0 Then

            ' Any existing TMP_ModuloCurricular is dropped first, so
            ' GeraTabela_TMP_ModuloCurricular always starts with no table present.
            If VerificaExisteTabela("TMP_ModuloCurricular", NomeProvider) Then
                Dim ConstruirSQL As String = "DROP TABLE TMP_ModuloCurricular"
                ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstruirSQL)
            End If

            GeraTabela_TMP_ModuloCurricular(NomeProvider)
        End If


    End Sub



End Class
