' Reads and writes EMAEI team records, each holding a user id, an Inicio–Termo period and a
' coordinator flag. Lookups for a date keep records whose period contains it, with both ends
' inclusive. Coordinator lookups take one matching coordinator row and get the display name
' through UtilizadorService. Every membership check funnels into the three-argument IsEquipaEMAEI,
' where a Nothing flag means any role. GetEquipaEMAEI resolves all names in one batch, and
' SaveEquipaEMAEI hands the stored Id back to the caller's object.
Imports InovarDal

Namespace DL54
Public Class DL54_EquipaEMAEIService

#Region "Coordenador EMAEI"

    ''' <summary>
    ''' Only the user id of one coordinator row active on the given date is read.
    ''' GetNomeCoordenadorEMAEI treats a result of 0 as meaning no coordinator.
    ''' </summary>
    Friend Shared Function GetIdUtilizadorCoordenadorEMAEI(data As Date) As Integer
        Return IdentDataConnection.GetScalar(Of IdentOrmModel.DL54_EquipaEMAEI, Integer)(Function(x) x.IDUtilizador, Function(x) x.IsCoordenador = True AndAlso x.Inicio <= data AndAlso x.Termo >= data)
    End Function

    ''' <summary>
    ''' Returns an empty string, not Nothing, when no coordinator covers the date, so callers can
    ''' display the result directly.
    ''' </summary>
    Public Shared Function GetNomeCoordenadorEMAEI(data As Date) As String
        Dim id = GetIdUtilizadorCoordenadorEMAEI(data)
        If (id = 0) Then
            Return String.Empty
        End If

        Dim serv As New GLOBAL_.UtilizadorService
        Return serv.GetRealUserName(id)
    End Function

    ''' <summary>
    ''' Unlike GetNomeCoordenadorEMAEI, this returns Nothing when no coordinator row covers the
    ''' date. The returned object carries the full record plus its resolved name.
    ''' </summary>
    Public Shared Function GetCoordenadorEMAEI(data As Date) As DL54_EquipaEMAEI
        Dim orm = IdentDataConnection.FirstOrDefault(Of IdentOrmModel.DL54_EquipaEMAEI)(Function(x) x.IsCoordenador = True AndAlso x.Inicio <= data AndAlso x.Termo >= data)

        If (orm Is Nothing) Then
            Return Nothing
        End If

        Dim item = New DL54_EquipaEMAEI(orm.Id, orm.IDUtilizador, orm.Inicio, orm.Termo, orm.IsCoordenador)
        item.Nome = (New GLOBAL_.UtilizadorService).GetRealUserName(orm.IDUtilizador)

        Return item
    End Function

#End Region

#Region "Equipa EMAEI"

    Public Shared Function IsCoordenadorEMAEI_Atual(idUtilizador As Integer) As Boolean
        ' Now.Date drops the time of day, so the check is made against today as a whole day.
        Return IsCoordenadorEMAEI(idUtilizador, Now.Date)
    End Function

    Public Shared Function IsCoordenadorEMAEI(idUtilizador As Integer, data As Date) As Boolean
        Return IsEquipaEMAEI(idUtilizador, data, True)
    End Function

    Public Shared Function IsEquipaEMAEI_Atual(idUtilizador As Integer) As Boolean
        Return IsEquipaEMAEI(idUtilizador, Now.Date)
    End Function

    Public Shared Function IsEquipaEMAEI(idUtilizador As Integer, data As Date) As Boolean
        Return IsEquipaEMAEI(idUtilizador, data, Nothing)
    End Function

    ''' <summary>
    ''' With coordenador set, the record's flag must equal it, so False matches only non-coordinator
    ''' members. With Nothing, any active record for the user counts.
    ''' </summary>
    Public Shared Function IsEquipaEMAEI(idUtilizador As Integer, data As Date, coordenador? As Boolean) As Boolean
        If (coordenador.HasValue) Then
            ' Here data.Date strips the time part, whereas the coordinator lookups above compare
            ' the date exactly as passed.
            Return IdentDataConnection.Any(Of IdentOrmModel.DL54_EquipaEMAEI)(Function(x) x.IDUtilizador = idUtilizador AndAlso x.IsCoordenador = coordenador.Value AndAlso x.Inicio <= data.Date AndAlso x.Termo >= data.Date)
        End If
        Return IdentDataConnection.Any(Of IdentOrmModel.DL54_EquipaEMAEI)(Function(x) x.IDUtilizador = idUtilizador AndAlso x.Inicio <= data.Date AndAlso x.Termo >= data.Date)
    End Function

    Public Shared Function GetEquipaEMAEI(inicio As Date, termo As Date) As List(Of DL54_EquipaEMAEI)
        ' Only records lying wholly inside the period are kept. For a period of days 1–30, a
        ' record covering days 25–40 is excluded even though it overlaps.
        Dim orms = IdentDataConnection.Select(Of IdentOrmModel.DL54_EquipaEMAEI)(Function(x) x.Inicio >= inicio AndAlso x.Termo <= termo)
        Dim result As New List(Of DL54_EquipaEMAEI)

        If (orms.Count = 0) Then
            Return result
        End If

        ' Names are fetched once for the distinct user ids. Any user missing from the result keeps
        ' Nome unset instead of failing.
        Dim hashNomes = GLOBAL_.UtilizadorService.HashNomesUtilizadores((From s In orms Select s.IDUtilizador).Distinct)

        For Each o In orms
            Dim item = New DL54_EquipaEMAEI(o.Id, o.IDUtilizador, o.Inicio, o.Termo, o.IsCoordenador)
            If (hashNomes.ContainsKey(o.IDUtilizador)) Then
                item.Nome = hashNomes.Item(o.IDUtilizador)
            End If

            result.Add(item)
        Next

        Return result
    End Function

    Public Shared Sub SaveEquipaEMAEI(toSave As DL54_EquipaEMAEI, user As String, ip As String)
        Dim orm = New IdentOrmModel.DL54_EquipaEMAEI(toSave.Id, toSave.IDUtilizador, toSave.Inicio, toSave.Termo, toSave.IsCoordenador)

        Dim s = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
        IdentDataConnection.Save(orm, s)
        ' The Id held by orm after Save is copied back, so the caller's object carries the key of
        ' the stored record.
        toSave.Id = orm.Id
    End Sub

    Public Shared Sub DeleteEquipaEMAEI(id As Integer, user As String, ip As String)
        IdentDataConnection.DeleteByIdParam(Of IdentOrmModel.DL54_EquipaEMAEI)(id)
    End Sub

#End Region

End Class
End Namespace
