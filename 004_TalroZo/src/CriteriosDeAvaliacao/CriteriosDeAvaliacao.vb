' Loads and stores a per-application course criteria configuration through NewModelPersistence,
' keyed by string constants. Get chooses a key from the app argument and deserializes it. If
' nothing is found, it builds a default and persists it through Save, so later reads find it. The
' web path first falls back to an older key before defaulting, while every other app value uses
' the professional key. Get and Save route by the same app test, so they agree on the primary key.
Imports MilaLia.Core.Persistence
Imports MilaLia.Core.Shared

Namespace CriteriosDeAvaliacao
    ''' <summary>
    ''' Obsolete with error set to True makes any reference to this class a compile error, pointing
    ''' callers to the named replacement.
    ''' </summary>
    <Obsolete("Usar Semestres.Criterios.CriteriosDeAvaliacaoConfigCursosService", True)>
    Public Class CriteriosDeAvaliacaoConfigCursosService

        ''' <summary>
        ''' Read only as a fallback in Get for the web app; nothing here writes to it.
        ''' </summary>
        Const KEY_OLD As String = "PreferenciaTipoDePercentagem"

        Const KEY As String = "CriteriosDeAvaliacaoConfigCursos"
        Const KEYPRO As String = "CriteriosDeAvaliacaoConfigCursosProfissional"


        Public Shared Function [Get](Optional app As AppItem = AppItem.ModuloAplicacaoWEB) As CriteriosDeAvaliacaoConfigCursos

            If app = AppItem.ModuloAplicacaoWEB Then
                ' If KEY is empty but KEY_OLD holds data, that data is returned without being
                ' copied to KEY, so the fallback read repeats on each call until a Save writes
                ' KEY.
                Dim config As CriteriosDeAvaliacaoConfigCursos = NewModelPersistence.DeSerializeModel(Of CriteriosDeAvaliacaoConfigCursos)(KEY)

                If config Is Nothing Then
                    config = NewModelPersistence.DeSerializeModel(Of CriteriosDeAvaliacaoConfigCursos)(KEY_OLD)
                End If

                If (config Is Nothing) Then
                    config = New CriteriosDeAvaliacaoConfigCursos() With {
                        .Opcao = 1,
                        .ApenasIntrumentosDaGrelha = False
                    }
                    Save(config)
                End If

                Return config
            Else
                ' Non-web apps have no legacy fallback key.
                Dim config As CriteriosDeAvaliacaoConfigCursos = NewModelPersistence.DeSerializeModel(Of CriteriosDeAvaliacaoConfigCursos)(KEYPRO)

                If (config Is Nothing) Then
                    config = New CriteriosDeAvaliacaoConfigCursos() With {
                        .Opcao = 1,
                        .ApenasIntrumentosDaGrelha = False
                    }
                    Save(config, AppItem.ModuloProfissional)
                End If

                Return config
            End If

        End Function

        Public Shared Sub Save(config As CriteriosDeAvaliacaoConfigCursos, Optional app As AppItem = AppItem.ModuloAplicacaoWEB)
            If app = AppItem.ModuloAplicacaoWEB Then
                NewModelPersistence.SerializeModel(Of CriteriosDeAvaliacaoConfigCursos)(config, KEY)
            Else
                NewModelPersistence.SerializeModel(Of CriteriosDeAvaliacaoConfigCursos)(config, KEYPRO)
            End If
        End Sub

        ''' <summary>
        ''' Builds a fresh model from the two values, replacing whatever was stored under the chosen
        ''' key.
        ''' </summary>
        Public Shared Sub Save(opcao As Integer, apenasInstrumentosDaGrelha As Boolean, Optional app As AppItem = AppItem.ModuloAplicacaoWEB)
            If app = AppItem.ModuloAplicacaoWEB Then
                NewModelPersistence.SerializeModel(Of CriteriosDeAvaliacaoConfigCursos)(
                    New CriteriosDeAvaliacaoConfigCursos() With {
                        .Opcao = opcao,
                        .ApenasIntrumentosDaGrelha = apenasInstrumentosDaGrelha
                    },
                    KEY)
            Else
                NewModelPersistence.SerializeModel(Of CriteriosDeAvaliacaoConfigCursos)(
                    New CriteriosDeAvaliacaoConfigCursos() With {
                        .Opcao = opcao,
                        .ApenasIntrumentosDaGrelha = apenasInstrumentosDaGrelha
                    },
                    KEYPRO)
            End If

        End Sub

    End Class

    Public Class CriteriosDeAvaliacaoConfigCursos

        Public Property Opcao As Integer

        ''' <summary>
        ''' Opcao keeps Integer's default of 0 here, which is why Get sets it to 1 when creating
        ''' defaults.
        ''' </summary>
        Public Sub New()
            ApenasIntrumentosDaGrelha = False
        End Sub

        Public Property ApenasIntrumentosDaGrelha As Boolean

    End Class

End Namespace
