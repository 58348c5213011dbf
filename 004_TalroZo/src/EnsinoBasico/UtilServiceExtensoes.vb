Imports System.Runtime.CompilerServices
Imports InovarDal

Namespace EnsinoBasico
    ''' <summary>
    ''' UtilService's lookups by key, callable on the key lists themselves (keys.HashTurma()).
    ''' </summary>
    Public Module UtilServiceExtensoes

        ''' <summary>
        ''' Each function here forwards its keys to the UtilService method of the same name and
        ''' returns that result unchanged, so any change to the lookups belongs in UtilService.
        ''' </summary>
        <Extension()>
        Public Function HashDisciplinas(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.Disciplina)
            Return UtilService.HashDisciplinas(pks)
        End Function

        ''' <summary>
        ''' Maps teacher keys to DALIDENT.Professor rows; CronogramaService calls the UtilService
        ''' form directly with the distinct teacher keys of a shift offering.
        ''' </summary>
        <Extension()>
        Public Function DaIdentProfs(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.Professor)
            Return UtilService.DaIdentProfs(pks)
        End Function

        <Extension()>
        Public Function HashTurma(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.Turma)
            Return UtilService.HashTurma(pks)
        End Function

        <Extension()>
        Public Function HashNomeAnoEscolar(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)
            Return UtilService.HashNomeAnoEscolar(pks)
        End Function

        ''' <summary>
        ''' Same pattern for school-group keys, returning DALIDENT.EscolasAgrupamento rows keyed by
        ''' the keys given.
        ''' </summary>
        <Extension()>
        Public Function HashEscolaAgrupamento(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento)
            Return UtilService.HashEscolaAgrupamento(pks)
        End Function

    End Module
End Namespace
