' Reads, creates and saves the grade bands that secondary-school statistics charts use, with one
' set for each application. Reading filters the stored rows by application and returns them
' ordered by start value. Saving writes each band back and copies the record's key into the
' caller's objects. When defaults are needed, five blank bands are built and classed by position
' as failure, success or quality success. They are then saved and returned with their keys.
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

''' <summary>
''' Classe que trata a configuração dos intervalos de notas para gráficos estatísticos do secundário
''' </summary>
Public Class IntervalosNotasEstatisticaService
    ''' <summary>
    ''' Obter configurações dos intervalos de notas para gráficos do secundário
    ''' </summary>
    ''' <param name="app">Aplicação que chama o método</param>
    Public Shared Function GetConfigGraficosSecundario(app As AppItem) As List(Of DTOConfiguracaoGraficos)
        Dim resultConf = New List(Of DTOConfiguracaoGraficos)

        ' The column is compared with the enum's integer value, so only this application's bands
        ' come back; an application with no rows yields an empty list.
        Dim result = DALENSINOBASICO.DB.Select().
            From(DALENSINOBASICO.ConfiguracaoGraficosSecundario.Schema).
            Where(DALENSINOBASICO.ConfiguracaoGraficosSecundario.Columns.AplicacaoOrigem).IsEqualTo(CInt(app)).ExecuteDataSet().Tables(0)

        For Each dr As DataRow In result.Rows
            Dim conf = New DTOConfiguracaoGraficos()
            ' The last argument of each DataRows.Try call is the value used for that field in
            ' place of the row's own.
            conf.PK_ConfiguracaoGraficos = DataRows.Try(dr, DALENSINOBASICO.ConfiguracaoGraficosSecundario.Columns.Pk_ConfiguracaoGraficosSecundario, 0)
            conf.Inicio = DataRows.Try(dr, DALENSINOBASICO.ConfiguracaoGraficosSecundario.Columns.Inicio, 0)
            conf.Fim = DataRows.Try(dr, DALENSINOBASICO.ConfiguracaoGraficosSecundario.Columns.Fim, 0)
            conf.AplicacaoOrigem = DataRows.Try(dr, DALENSINOBASICO.ConfiguracaoGraficosSecundario.Columns.AplicacaoOrigem, AppItem.Profissional)
            conf.TipoSucesso = DataRows.Try(dr, DALENSINOBASICO.ConfiguracaoGraficosSecundario.Columns.TipoSucesso, ConfiguracaoGraficosTipoSucesso.Sucesso)

            resultConf.Add(conf)
        Next
        ' Sorting by Inicio returns the bands in ascending start order whatever order the database
        ' gives, and OrderBy keeps rows with equal Inicio in their read order.
        Return resultConf.OrderBy(Function(x) x.Inicio).ToList
    End Function

    Private Shared Function GetEmptyConfigGraficosSecundario(app As AppItem) As List(Of DTOConfiguracaoGraficos)
        ' Builds five new bands for the given application, each given its kind from its position 1 to 5.
        ' Inicio and Fim keep their default values.
        Return Enumerable.Range(1, 5).Select(Function(x) New DTOConfiguracaoGraficos() With {
                                             .PK_ConfiguracaoGraficos = 0,
                                             .AplicacaoOrigem = app,
                                             .TipoSucesso = GetTipoSucesso(x)
                                             }).ToList
    End Function

    Public Shared Function GetAndSaveDefaultConfigGraficosSecundario(app As AppItem) As List(Of DTOConfiguracaoGraficos)
        Dim result = GetEmptyConfigGraficosSecundario(app)
        ' The save writes each record's key into these same objects, so the returned list carries
        ' keys instead of the 0 set when they were built.
        SaveConfigGraficosSecundario(result, "Galmelio+AZ", "")
        Return result
    End Function

    Public Shared Sub SaveConfigGraficosSecundario(config As List(Of DTOConfiguracaoGraficos), user As String, ip As String)
        ' The one value built here from the user and the address is passed to every record's Save.
        Dim bySubSonic As String = UtilService.BuildBySubSonic(user, ip, 255)
        For Each cnfDTO In config
            Dim cnfDAL As New DALENSINOBASICO.ConfiguracaoGraficosSecundario(cnfDTO.PK_ConfiguracaoGraficos)
            cnfDAL.Inicio = cnfDTO.Inicio
            cnfDAL.Fim = cnfDTO.Fim
            cnfDAL.AplicacaoOrigem = cnfDTO.AplicacaoOrigem
            cnfDAL.TipoSucesso = cnfDTO.TipoSucesso
            cnfDAL.Save(bySubSonic)
            ' The DTO is updated in place, so after the loop the caller's list holds the key each
            ' saved record reports.
            cnfDTO.PK_ConfiguracaoGraficos = cnfDAL.Pk_ConfiguracaoGraficosSecundario
        Next
    End Sub

    Private Shared Function GetTipoSucesso(index As Integer) As ConfiguracaoGraficosTipoSucesso
        ' Worked through for positions 1 to 5: 1 and 2 give Insucesso, 3 gives Sucesso, 4 and 5
        ' give SucessoQualidade; any value below 3, including 0 or negatives, also gives
        ' Insucesso.
        If index = 3 Then
            Return ConfiguracaoGraficosTipoSucesso.Sucesso
        ElseIf index > 3 Then
            Return ConfiguracaoGraficosTipoSucesso.SucessoQualidade
        Else
            Return ConfiguracaoGraficosTipoSucesso.Insucesso
        End If

    End Function

End Class
