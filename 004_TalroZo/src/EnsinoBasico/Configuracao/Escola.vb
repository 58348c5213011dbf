' Loads and saves one settings object per school, stored under a key made of a fixed prefix and
' the school id. Listar returns the stored DTOConfiguracao, or a fresh default one when nothing is
' stored. Gravar writes a DTO back after filling each property the caller didn't assign from the
' stored copy, so a partial edit keeps the other saved values. The merge depends on the DTO
' recording every assigned property in DirtyProps, and on a shared reflection cache of its public
' properties that the constructor builds.
Imports TalroZo.EnsinoBasico.ConfiguracaoEscola

Namespace EnsinoBasico.ConfiguracaoEscola

    Public Class Escola

#Region "Cache"

        ''' <summary>
        ''' Shared by all instances, this maps each public property name of DTOConfiguracao to its
        ''' PropertyInfo, so Gravar can copy values by name. The Friend members DirtyProps and IsNew
        ''' are not public, so they aren't included.
        ''' </summary>
        Shared PropCache As Dictionary(Of String, System.Reflection.PropertyInfo)

#End Region

#Region "Constructor"

        Public Sub New()
            ' Gravar reads PropCache, so an instance must be constructed before saving; the first
            ' construction fills the cache.
            InitPropCache()
        End Sub

#End Region

#Region "Métodos Públicos"

#Region "Servico de Escola"

        ''' <summary>
        ''' When nothing is stored for the key, a default DTO comes back with IsNew still True.
        ''' Otherwise tracking is reset so the loaded values don't count as edits.
        ''' </summary>
        Public Function Listar(ByVal pkEscola As Integer) As DTOConfiguracao
            Dim modelo As DTOConfiguracao = NewModelPersistence.DeSerializeModel(Of Escola.DTOConfiguracao)(Key(pkEscola))

            If modelo Is Nothing Then
                Return New DTOConfiguracao
            Else
                modelo.FinishedLoadWork()
                Return modelo
            End If
        End Function

        Public Sub Gravar(pkEscola As Integer, config As DTOConfiguracao)
            ' If nothing has been assigned since load or creation, there is nothing to save and no
            ' write happens.
            If config.DirtyProps.Count = 0 Then
                Exit Sub
            End If

            ' DirtyProps can hold a name more than once, hence Distinct. For example, if only
            ' APIKeyUntis was set (even twice), 1 < 4, so the three other values come from the
            ' stored copy. If all four were set, the merge is skipped.
            If config.DirtyProps.Distinct().Count() < PropCache.Count Then
                Dim atual As DTOConfiguracao = Listar(pkEscola)
                ' With no stored settings there is nothing to merge, and unassigned properties
                ' keep their defaults.
                If Not atual.IsNew Then
                    For Each prop In PropCache
                        Dim nome As String = prop.Key
                        If config.DirtyProps.Contains(nome) Then
                        Else
                            Dim pi As Reflection.PropertyInfo = prop.Value
                            Dim value As Object = pi.GetValue(atual, Nothing)
                            ' SetValue goes through the setter, so each copied name is also added
                            ' to config.DirtyProps.
                            pi.SetValue(config, value, Nothing)
                        End If
                    Next
                End If
            End If

            NewModelPersistence.SerializeModel(Of DTOConfiguracao)(config, Key(pkEscola))
        End Sub

        Private Function Key(pkEscola As Integer) As String
            ' For school 12 this gives the fixed prefix, then "::", then 12, so each school has
            ' its own stored entry.
            Return String.Join("::", New Object() {"FBC79E05-AACA-4B33-B523-E79CB8F09F38", pkEscola})
        End Function

#End Region

#End Region

#Region "Métodos Privados"

        Private Sub InitPropCache()
            ' Later constructions reuse the cache that the first one filled.
            If PropCache IsNot Nothing AndAlso PropCache.Count > 0 Then
                Exit Sub
            End If

            Dim dto As New DTOConfiguracao
            Dim propInfo As Reflection.PropertyInfo() = dto.GetType().GetProperties
            PropCache = propInfo.ToDictionary(Function(k) k.Name, Function(v) v)
        End Sub

#End Region

#Region "Classes"

        ''' <summary>
        ''' Each public setter appends its property name to DirtyProps. Gravar uses this list to
        ''' tell values the caller edited from values to take from storage.
        ''' </summary>
        Public Class DTOConfiguracao
            Friend Property DirtyProps As New List(Of String)
            Friend Property IsNew As Boolean = True

            Private _APIKeyUntis As String = ""
            Private _UtilizadoresPodemEditarEmail As Boolean = False
            Private _DTPodeJustificarFaltasTodosPeriodos As Boolean = False
            Private _CalculaContagemPelasHoras As Boolean = False

            Public Property APIKeyUntis As String
                Get
                    Return _APIKeyUntis
                End Get
                Set(value As String)
                    _APIKeyUntis = value
                    DirtyProps.Add("APIKeyUntis")
                End Set
            End Property

            Public Property UtilizadoresPodemEditarEmail As Boolean
                Get
                    Return _UtilizadoresPodemEditarEmail
                End Get
                Set(value As Boolean)
                    _UtilizadoresPodemEditarEmail = value
                    DirtyProps.Add("UtilizadoresPodemEditarEmail")
                End Set
            End Property

            Public Property DTPodeJustificarFaltasTodosPeriodos As Boolean
                Get
                    Return _DTPodeJustificarFaltasTodosPeriodos
                End Get
                Set(value As Boolean)
                    _DTPodeJustificarFaltasTodosPeriodos = value
                    DirtyProps.Add("DTPodeJustificarFaltasTodosPeriodos")
                End Set
            End Property

            Public Property CalculaContagemPelasHoras As Boolean
                Get
                    Return _CalculaContagemPelasHoras
                End Get
                Set(value As Boolean)
                    _CalculaContagemPelasHoras = value
                    DirtyProps.Add("CalculaContagemPelasHoras")
                End Set
            End Property

            Friend Sub FinishedLoadWork()
                ' Listar calls this after loading, so any names recorded while the object was
                ' being filled are discarded, and IsNew shows the object came from storage.
                DirtyProps = New List(Of String)
                IsNew = False
            End Sub
        End Class

#End Region

    End Class

End Namespace
