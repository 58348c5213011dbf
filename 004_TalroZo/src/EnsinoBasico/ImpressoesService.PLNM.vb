Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The name of the Portuguese-as-a-non-native-language subject (379) of a student's subjects (rows with
        ''' Pk_Disciplina, NomeExtenso, Fk_Matricula, Pk_LinhaMatricula) followed by its level in each school year
        ''' (the enrolment line's MEGA parameter, as EB009E reads the PLNM level), e.g. "PLNM (A2 - 2023/2024, B1 - 2024/2025)".
        ''' </summary>
        Private Function GetNomePLNMComNivel(dtDisciplinas As DataTable, anoLectivoPorMatricula As Dictionary(Of Integer, Integer)) As String
            Dim linhas = dtDisciplinas.Rows.Cast(Of DataRow)().Where(Function(r) r.Try("Pk_Disciplina", 0) = 379).ToList()
            Dim nome As String = linhas.Select(Function(r) r.Try("NomeExtenso")).FirstOrDefault(Function(n) Not String.IsNullOrWhiteSpace(n))
            If nome Is Nothing Then nome = ""
            If Not dtDisciplinas.Columns.Contains("Pk_LinhaMatricula") Then Return nome

            Dim matriculaPorLinha = linhas.Where(Function(r) r.Try("Pk_LinhaMatricula", 0) > 0).
                GroupBy(Function(r) r.Try("Pk_LinhaMatricula", 0)).ToDictionary(Function(g) g.Key, Function(g) g.First().Try("Fk_Matricula", 0))
            If matriculaPorLinha.Count = 0 Then Return nome
            Dim parametros = InovarDal.DataAcessFactorys.ParametroMegaFactory.GetListaParametros(MilaLia.Core.Shared.AppItem.per, matriculaPorLinha.Keys.ToList())
            Dim niveis = parametros.Where(Function(p) Not String.IsNullOrWhiteSpace(p.Parametro)).
                Select(Function(p) Tuple.Create(MilaLia.Core.Extensions.Collections.Dictionaries.Try(anoLectivoPorMatricula, matriculaPorLinha(p.IdLinhaMatricula), 0), p.Parametro.Trim())).
                Distinct().OrderBy(Function(x) x.Item1).
                Select(Function(x) If(x.Item1 > 0, x.Item2 & " - " & x.Item1 & "/" & (x.Item1 + 1), x.Item2)).ToList()
            If niveis.Count = 0 Then Return nome
            Return nome & " (" & String.Join(", ", niveis) & ")"
        End Function

    End Class
End Namespace
