' Works out the current school year for each teaching type and stores it in a single configuration
' row. The stored value for the type is used first. If there is no row, or the field for that type
' is Nothing, the highest year from the consulting API is used instead. The save methods load that
' row, or create one when the table is empty, set one year field and save it on the same
' connection. The private GetConfigBD overload takes the caller's open connection so the read and
' the save share it.
Imports i9.Services
Imports InovarDal.DataConnection
Imports ServiceStack.OrmLite

Namespace AppServices
Public Class AnoLetivoService

  ''' <summary>
  ''' Returns 0 only when nothing is stored for the type and the API lists no years at all.
  ''' </summary>
  Public Shared Function GetAnoLectivo(tipoEnsino As Enumeracoes.TiposEnsino) As Integer
    Dim anoLetivoBd As Integer? = GetAnoLetivoAppBD(tipoEnsino)
    If anoLetivoBd IsNot Nothing Then Return anoLetivoBd.Value

    Return GetMaxAnoLectivoConsulta(tipoEnsino)
  End Function

  Public Shared Function GetConfigBD() As GalmelioDal.IdentOrmModel.AppAlunoConfiguracao
    Using db As IDbConnection = GalmelioDal.IdentDataConnection.DBFactory.OpenDbConnection
      Return GetConfigBD(db)
    End Using
    Return Nothing
  End Function

  ''' <summary>
  ''' Only two fields can be set here: Profissional writes the professional year and every other
  ''' case writes the regular one. Passing Nothing for ano clears the field, so GetAnoLectivo falls
  ''' back to the API for that type.
  ''' </summary>
  Public Shared Sub SaveConfigBD(ano As Integer?, isProfissional As Boolean, user As String, ip As String)
    Dim userSave As String = TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
    Using db As IDbConnection = GalmelioDal.IdentDataConnection.DBFactory.OpenDbConnection
      Dim conf As GalmelioDal.IdentOrmModel.AppAlunoConfiguracao = GetConfigBD(db)
      If conf Is Nothing Then
        conf = New GalmelioDal.IdentOrmModel.AppAlunoConfiguracao
      End If
      If isProfissional Then
        conf.AnoLetivoProfissional = ano
      Else
        conf.AnoLetivoRegular = ano
      End If
      GalmelioDal.OrmObjectsExtensions.Save(db, conf, userSave)
    End Using
  End Sub

  ''' <summary>
  ''' Unlike SaveConfigBD, this one also routes Recorrente to its own field, and any other type goes
  ''' to the regular field.
  ''' </summary>
  Public Shared Sub SaveConfigAnoLetivo(ano As Integer?, tipoEnsino As Enumeracoes.TiposEnsino, user As String, ip As String)
    Dim userSave As String = TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
    Using db As IDbConnection = GalmelioDal.IdentDataConnection.DBFactory.OpenDbConnection
      Dim conf As GalmelioDal.IdentOrmModel.AppAlunoConfiguracao = GetConfigBD(db)
      If conf Is Nothing Then
        conf = New GalmelioDal.IdentOrmModel.AppAlunoConfiguracao
      End If
      Select Case tipoEnsino
        Case Enumeracoes.TiposEnsino.Profissional
          conf.AnoLetivoProfissional = ano
        Case Enumeracoes.TiposEnsino.Recorrente
          conf.AnoLetivoRecorrente = ano
        Case Else
          conf.AnoLetivoRegular = ano
      End Select
      GalmelioDal.OrmObjectsExtensions.Save(db, conf, userSave)
    End Using
  End Sub

#Region "* Private Methods *"
  Private Shared Function GetConfigBD(db As IDbConnection) As GalmelioDal.IdentOrmModel.AppAlunoConfiguracao
    ' The Id > 0 filter matches any saved row, so the first one is returned. Nothing comes back on
    ' an empty table, which the save methods treat as a cue to create the row.
    Return db.FirstOrDefault(Of GalmelioDal.IdentOrmModel.AppAlunoConfiguracao)(Function(x) x.Id > 0) 'tem apenas um registo
  End Function

  Private Shared Function GetAnoLetivoAppBD(tipoEnsino As Enumeracoes.TiposEnsino) As Integer?
    Dim conf As GalmelioDal.IdentOrmModel.AppAlunoConfiguracao = GetConfigBD()
    If conf Is Nothing Then
      Return Nothing
    End If
    Select Case tipoEnsino
      Case Enumeracoes.TiposEnsino.Profissional
        Return conf.AnoLetivoProfissional
      Case Enumeracoes.TiposEnsino.Recorrente
        Return conf.AnoLetivoRecorrente
      Case Else
        Return conf.AnoLetivoRegular
    End Select
  End Function

  Private Shared Function GetAnosLectivos(tipo As Enumeracoes.TiposEnsino) As IEnumerable(Of TalroZo.Consulta.Administracao.Preferences.AnosLetvos)
    Dim p As New TalroZo.Consulta.Administracao.API
    ' The ascending sort is what lets GetMaxAnoLectivoConsulta take Last as the highest year.
    Return p.LoadAnosLectivos(tipo).OrderBy(Function(x) x.Ano)
  End Function

  ''' <summary>
  ''' For example, years 2021, 2023 and 2022 sort to 2021, 2022, 2023 and the result is 2023. An
  ''' empty list returns 0, because calling Last on it would throw.
  ''' </summary>
  Private Shared Function GetMaxAnoLectivoConsulta(tipo As Enumeracoes.TiposEnsino) As Integer
    Dim anos As IEnumerable(Of TalroZo.Consulta.Administracao.Preferences.AnosLetvos) = GetAnosLectivos(tipo)
    If Not anos.Any Then
      Return 0
    End If
    Return anos.Last.Ano
  End Function

#End Region

End Class
End Namespace
