' Builds a map from each turma found among records with AplicacaoOrigem 2 to the grades its
' behaviour configuration marks as positive.
Imports InovarDal.DataStructRegular
Imports InovarDal.Properties
Imports TalroZo.DALDTOs
Imports System.Data.SqlClient

Namespace DataWareHouseV2
    Partial Public Class DataWareHouseLoaderV2
        'REGULAR ------------------------------------------------------------------------------------------------------------------------------------------------------

        Private Function GetGrausComportamentoPositivosRegular(comportamentos As List(Of DTOFinalPeriodoComportamentoDWH)) As Dictionary(Of Integer, List(Of Integer))
            Dim result = New Dictionary(Of Integer, List(Of Integer))
            ' Null or empty input returns an empty dictionary, never Nothing.
            If comportamentos Is Nothing OrElse Not comportamentos.Any() Then Return result

            ' Distinct means each turma's configuration is fetched only once, however many records
            ' share it.
            Dim turmas = comportamentos.Where(Function(x) x.AplicacaoOrigem = 2).Select(Function(x) x.PK_Turma).Distinct

            If Not turmas.Any Then Return result

            For Each turma In turmas
                Dim turmaID = turma
                Dim config As ConfigTurmaComportamento = _dadosExtraLoader.GetConfigTurma(turmaID).Comportamento

                ' Turmas lacking a behaviour config or grade list get no key, so callers should
                ' use TryGetValue.
                If config Is Nothing OrElse config.Graus Is Nothing Then Continue For
                ' Grades keep their configured order; if none is positive the turma maps to an
                ' empty list.
                result(turmaID) = config.Graus.Where(Function(x) x.Positiva).Select(Function(x) x.Grau).ToList
            Next

            Return result
        End Function
    End Class

End Namespace
