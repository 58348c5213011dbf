Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    Partial Public Class SetoresService

        ''' <summary>
        ''' Each sector's key mapped to the key of its type's sector: the lowest key among the sectors of the same
        ''' TipoSector (E_Sector). Sectors with no type are left out.
        ''' </summary>
        Public Function GetDicTipoSector() As Dictionary(Of Integer, Integer)
            Dim d As New Dictionary(Of Integer, Integer)
            Dim dt As DataTable = DALSASE.DB.Select(DALSASE.Sector.Columns.Pk_Sector, DALSASE.Sector.Columns.TipoSector).From(DALSASE.Sector.Schema) _
                .OrderAsc(DALSASE.Sector.Columns.Pk_Sector).ExecuteDataSet().Tables(0)
            Dim baseDoTipo As New Dictionary(Of String, Integer)
            For Each row As DataRow In dt.Rows
                Dim tipo As String = row.Try(DALSASE.Sector.Columns.TipoSector, "").Trim
                If tipo = "" Then Continue For
                Dim pk As Integer = row.Try(DALSASE.Sector.Columns.Pk_Sector, 0)
                If Not baseDoTipo.ContainsKey(tipo) Then baseDoTipo(tipo) = pk
                d(pk) = baseDoTipo(tipo)
            Next
            Return d
        End Function

        ''' <summary>
        ''' The base sector of the sector's group: the lowest key among the sectors of the same GrupoSector;
        ''' 0 when the sector is unknown.
        ''' </summary>
        Public Function GetIDGrupoSetorBasePeloIDSetor(ByVal IDSetor As Integer) As Integer
            Dim s As New DALSASE.Sector(IDSetor)
            If s.IsNew Then Return 0
            Dim ids As List(Of Integer) = GetIDSectoresPeloGrupo(s.GrupoSector)
            Return If(ids.Count > 0, ids(0), IDSetor)
        End Function

        ''' <summary>
        ''' The sectors that the previous year's charges or needs lists use but that have no availability row in
        ''' that year get one (with the flag given), so that the copy into the new year carries them.
        ''' </summary>
        Public Sub CriaNovosSetoresEmFalta(ByVal AnoAnterior As Integer, ByVal NovoAno As Integer, ByVal Disponivel As Boolean, ByVal UtilizadorLog As String)
            Dim comLinha As New HashSet(Of Integer)(DALSASE.DB.Select(DALSASE.DisponibilidadeSectorAnoEconomico.Columns.Fk_Sector) _
                .From(DALSASE.DisponibilidadeSectorAnoEconomico.Schema) _
                .Where(DALSASE.DisponibilidadeSectorAnoEconomico.Columns.AnoEconomico).IsEqualTo(AnoAnterior) _
                .ExecuteDataSet().Tables(0).Distinct(DALSASE.DisponibilidadeSectorAnoEconomico.Columns.Fk_Sector))
            Dim usados As New HashSet(Of Integer)
            usados.UnionWith(DALSASE.DB.Select(DALSASE.Encargo.Columns.Fk_Setor).From(DALSASE.Encargo.Schema) _
                .Where(DALSASE.Encargo.Columns.AnoEconomico).IsEqualTo(AnoAnterior).ExecuteDataSet().Tables(0).Distinct(DALSASE.Encargo.Columns.Fk_Setor))
            usados.UnionWith(DALSASE.DB.Select(DALSASE.RelacaoNecessidade.Columns.Fk_Sector).From(DALSASE.RelacaoNecessidade.Schema) _
                .Where(DALSASE.RelacaoNecessidade.Columns.AnoEconomico).IsEqualTo(AnoAnterior).ExecuteDataSet().Tables(0).Distinct(DALSASE.RelacaoNecessidade.Columns.Fk_Sector))
            For Each idSector As Integer In usados
                If idSector = 0 OrElse comLinha.Contains(idSector) Then Continue For
                If New DALSASE.Sector(idSector).IsNew Then Continue For
                Dim linha As New DALSASE.DisponibilidadeSectorAnoEconomico()
                linha.Fk_Sector = idSector
                linha.AnoEconomico = AnoAnterior
                linha.Disponivel = Disponivel
                linha.Save(UtilizadorLog)
            Next
        End Sub

        ''' <summary>
        ''' Sets the availability of the year's sectors: available are the sectors the year lists (keys up to 30,
        ''' and from 2018 on the 10#09 to 10#11 subsectors, as AnoEconomicoService.Get_Sectores lists them); the
        ''' others are not.
        ''' </summary>
        Public Sub AtualizaDisponibilidadeSetores(ByVal AnoEconomico As Integer, ByVal UtilizadorLog As String)
            Dim subSectores As String() = {"10#09", "10#10", "10#11"}
            Dim linhas As DataTable = DALSASE.DB.Select().From(DALSASE.DisponibilidadeSectorAnoEconomico.Schema) _
                .Where(DALSASE.DisponibilidadeSectorAnoEconomico.Columns.AnoEconomico).IsEqualTo(AnoEconomico).ExecuteDataSet().Tables(0)
            For Each row As DataRow In linhas.Rows
                Dim s As New DALSASE.Sector(row.Try(DALSASE.DisponibilidadeSectorAnoEconomico.Columns.Fk_Sector, 0))
                Dim disponivel As Boolean = Not s.IsNew AndAlso (s.Pk_Sector <= 30 OrElse (AnoEconomico >= 2018 AndAlso subSectores.Contains(If(s.SubSector, "").Trim)))
                Dim linha As New DALSASE.DisponibilidadeSectorAnoEconomico(row.Try(DALSASE.DisponibilidadeSectorAnoEconomico.Columns.Pk_DisponibilidadeSectorAnoEconomicoes, 0))
                If linha.IsNew OrElse linha.Disponivel = disponivel Then Continue For
                linha.Disponivel = disponivel
                linha.Save(UtilizadorLog)
            Next
        End Sub

    End Class
End Namespace
