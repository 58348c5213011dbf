Option Strict On

Imports System.Data.SqlClient
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_.MISI
Imports SubSonic

Namespace GLOBAL_
''' <summary>
''' Service for the reasons given for unnumbered lesson summaries, and for checking which reasons
''' summaries use.
''' </summary>
Public Class MotivosSumarioService

    Public Shared Function GetMotivos() As List(Of DALIDENT.MotivosSumarioNaoNumerado)

        Dim col As New DALIDENT.MotivosSumarioNaoNumeradoCollection
        Return col.Load().ToList()

    End Function

    Public Shared Function GetMotivosAtivos() As List(Of DALIDENT.MotivosSumarioNaoNumerado)
        Dim col = New DALIDENT.MotivosSumarioNaoNumeradoCollection().Where(DALIDENT.MotivosSumarioNaoNumerado.Columns.Ativo, True).Load()

        Return col.ToList()
    End Function

    ''' <summary>
    ''' Stored reasons whose key is not in the list are deleted first, then every item in the list
    ''' is saved, so the list becomes the full set of reasons.
    ''' </summary>
    Public Shared Function SaveMotivos(lista As List(Of DALIDENT.MotivosSumarioNaoNumerado)) As List(Of DALIDENT.MotivosSumarioNaoNumerado)
        Dim idsMantidos = lista.Select(Function(x) x.Pk_MotivosSumarioNaoNumerado)
        Dim bd = GetMotivos()
        bd.RemoveAll(Function(x) idsMantidos.Contains(x.Pk_MotivosSumarioNaoNumerado))

        '' Apagar os que já não existem
        bd.ForEach(Sub(x) DALIDENT.MotivosSumarioNaoNumerado.Delete(x.Pk_MotivosSumarioNaoNumerado))

        lista.ForEach(
            Sub(x)
                x.Save()
            End Sub)


        Return lista
    End Function

    Public Shared Function TemMotivos() As Boolean
        Return GetMotivosAtivos().Any()
    End Function

    '''<summary>
    ''' Verifica se existem sumários que referenciam cada motivo passado na lista
    ''' </summary>
    ''' <param name="pkMotivos">Lista de Pk´s dos motivos</param>
    ''' <returns>Um Dictionary em que a chave é o id de cada motivo
    '''          e o valor um boleano que indica se existe ou não.
    '''          O dicionário pode não ter elementos se a lista passada por parâmetro for nula.</returns>
    Public Shared Function VerificaMotivosComSumarios(pkMotivos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)
        ' An empty list returns an empty dictionary without querying.
        If Not pkMotivos.HasItems() Then Return New Dictionary(Of Integer, Boolean)

        Dim listadistintos As List(Of Integer) = pkMotivos.Distinct().ToList()
        ' Every distinct id starts as False, so ids with no summaries still appear.
        Dim retorno As Dictionary(Of Integer, Boolean) = listadistintos.ToDictionary(Function(k) k, Function(v) False)
        '' Caso o SumarioMotivoNaoNumerado não tenha motivo (e mantenha o default: 0)
        retorno(0) = False


        ' Batches of 2000 ids keep each IN list below the 2100 parameters SQL Server accepts per
        ' request.
        Dim list = (New UtilService).GetSplittedList(listadistintos, 2000)

        For Each eachPkMotivos In list
            Dim tabela = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Motivo, DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Motivo, SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Pk_SumarioMotivoNaoNumerado, "Total", SubSonic.AggregateFunction.Count)) _
                                    .From(DALENSINOBASICO.SumarioMotivoNaoNumerado.Schema) _
                                    .Where(DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Motivo).In(eachPkMotivos) _
                                    .ExecuteDataSet() _
                                    .Tables(0)

            For Each l As DataRow In tabela.Rows
                ' A row with a null reason is read as id 0, which lands on the key added above.
                Dim idMotivo As Integer = DataRows.Try(l, DALENSINOBASICO.SumarioMotivoNaoNumerado.Columns.Fk_Motivo, 0)
                ' OrElse keeps a True once set, so a later row cannot turn it back to False.
                retorno(idMotivo) = MilaLia.Core.Extensions.Collections.Dictionaries.Try(retorno, idMotivo, False) OrElse DataRows.Try(l, "Total", 0) > 0
            Next
        Next

        ' Remove o valo default 0 que não deveria ser pesquisado 
        ' a chave é meramente para quando o sumario não tem motivo
        retorno.Remove(0)

        Return retorno
    End Function
End Class
End Namespace
