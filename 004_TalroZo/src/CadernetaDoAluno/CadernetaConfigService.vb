' Reads and writes the display titles of three program menu headings (domains, contents and
' descriptors), stored per level (Fk_Nivel) in ConfiguracaoTitulosPrograma through SubSonic
' queries. The readers copy rows into DtoConfigMenuProgramas objects. When a level has no row, the
' single getter returns in-memory defaults from NovaConfigPadrao and does not save them. Each
' updater looks up the level's row, changes one text field and saves it, so the first update for a
' level also stores the other two defaults.
Imports SubSonic
Imports InovarDal.DALENSINOBASICO

Namespace CadernetaDoAluno
Public Class CadernetaConfigService

    Function GetListOfMenuProgramasConfig() As Generic.List(Of TalroZo.DALDTOs.DtoConfigMenuProgramas)
        Dim anos As New List(Of TalroZo.DALDTOs.DtoConfigMenuProgramas)


        ' The query has no filter, so the list gets one DTO per stored row, in whatever order the
        ' query returns them. An empty table gives an empty list.
        Dim Col = DB.Select().From(ConfiguracaoTitulosPrograma.Schema).ExecuteAsCollection(Of ConfiguracaoTitulosProgramaCollection)()
        For Each obj As ConfiguracaoTitulosPrograma In Col
            anos.Add(New TalroZo.DALDTOs.DtoConfigMenuProgramas(obj.Pk_ConfiguracaoTitulosPrograma, obj.Fk_Nivel, obj.DisplayTextDominios, obj.DisplayTextConteudos, obj.DisplayTextDesritores))
        Next
        Return anos
    End Function

    Function GetMenuProgramasConfig(ByVal idNivel As Int32) As TalroZo.DALDTOs.DtoConfigMenuProgramas
        ' ExecuteSingle yields Nothing when no row matches the level, which the next line handles.
        Dim config As ConfiguracaoTitulosPrograma = DB.Select().From(ConfiguracaoTitulosPrograma.Schema).Where(ConfiguracaoTitulosPrograma.Columns.Fk_Nivel).IsEqualTo(idNivel).ExecuteSingle(Of ConfiguracaoTitulosPrograma)()
        ' The default record is never saved here, so the returned DTO carries the key value of an
        ' unsaved record.
        If config Is Nothing Then config = NovaConfigPadrao(idNivel)
        Return New TalroZo.DALDTOs.DtoConfigMenuProgramas(config.Pk_ConfiguracaoTitulosPrograma, config.Fk_Nivel, config.DisplayTextDominios, config.DisplayTextConteudos, config.DisplayTextDesritores)
    End Function

    Sub UpdateDisplayTextDominios(ByVal idNivel As Int32, ByVal newText As String)
        ' If no row exists for idNivel, a new one is created with the defaults from
        ' GetMenuProgramasConfig.
        Dim config As ConfiguracaoTitulosPrograma = DB.Select().From(ConfiguracaoTitulosPrograma.Schema).Where(ConfiguracaoTitulosPrograma.Columns.Fk_Nivel).IsEqualTo(idNivel).ExecuteSingle(Of ConfiguracaoTitulosPrograma)()
        ' An existing row is reopened through the key constructor. A missing row starts from the
        ' defaults, so saving it inserts a new row.
        Dim toUpdate As ConfiguracaoTitulosPrograma = If(config Is Nothing, NovaConfigPadrao(idNivel), New ConfiguracaoTitulosPrograma(config.Pk_ConfiguracaoTitulosPrograma))
        toUpdate.DisplayTextDominios = newText
        ' Save runs only when the record reports unsaved changes.
        If (toUpdate.IsDirty) Then
            toUpdate.Save()
        End If

    End Sub

    Sub updateDisplayTextConteudos(ByVal idNivel As Int32, ByVal newText As String)
        Dim config As ConfiguracaoTitulosPrograma = DB.Select().From(ConfiguracaoTitulosPrograma.Schema).Where(ConfiguracaoTitulosPrograma.Columns.Fk_Nivel).IsEqualTo(idNivel).ExecuteSingle(Of ConfiguracaoTitulosPrograma)()
        Dim toUpdate As ConfiguracaoTitulosPrograma = If(config Is Nothing, NovaConfigPadrao(idNivel), New ConfiguracaoTitulosPrograma(config.Pk_ConfiguracaoTitulosPrograma))
        toUpdate.DisplayTextConteudos = newText
        If (toUpdate.IsDirty) Then
            toUpdate.Save()
        End If

    End Sub

    Sub updateDisplayTextDescritores(ByVal idNivel As Int32, ByVal newText As String)
        Dim config As ConfiguracaoTitulosPrograma = DB.Select().From(ConfiguracaoTitulosPrograma.Schema).Where(ConfiguracaoTitulosPrograma.Columns.Fk_Nivel).IsEqualTo(idNivel).ExecuteSingle(Of ConfiguracaoTitulosPrograma)()
        Dim toUpdate As ConfiguracaoTitulosPrograma = If(config Is Nothing, NovaConfigPadrao(idNivel), New ConfiguracaoTitulosPrograma(config.Pk_ConfiguracaoTitulosPrograma))
        toUpdate.DisplayTextDesritores = newText
        If (toUpdate.IsDirty) Then
            toUpdate.Save()
        End If

    End Sub

    ''' <summary>
    ''' Builds an unsaved record for the given level. Its titles are the fallback values used by
    ''' both the getter and the updaters.
    ''' </summary>
    Private Function NovaConfigPadrao(ByVal idNivel As Int32) As ConfiguracaoTitulosPrograma
        Dim config As New ConfiguracaoTitulosPrograma
        config.Fk_Nivel = idNivel
        config.DisplayTextDominios = "Dominios"
        config.DisplayTextConteudos = "Conteudos"
        config.DisplayTextDesritores = "Descritores"
        Return config
    End Function

End Class
End Namespace
