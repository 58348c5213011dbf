' Builds and queries a fixed, in-memory catalogue of vocational course components for basic and
' secondary levels, with a separate set for the Açores. The catalogue is filled lazily, once, by
' Init under a lock, and every public lookup calls Init before reading it. Lookups that depend on
' the teaching level ask the turma service which vocational cycles a level key belongs to, and
' then filter the catalogue by region and level. The remaining helpers map component descriptions
' to short initials and test strings against either form.
Imports System.ComponentModel
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Vocacional

    Public Class Enums
        ''' <summary>
        ''' These descriptions are matched by exact string in Init, GetComponenteId and
        ''' GetComponenteVocacional, and the two estágio texts must keep the "Estágio Formativo"
        ''' substring, because GetInicials and the GetIfEF helpers test for it.
        ''' </summary>
        Public Const DESCRICAO_COMPONENTE_VOCACIONAL As String = "Vocacional"
        Public Const DESCRICAO_COMPONENTE_PRATICA As String = "Prática simulada"
        Public Const DESCRICAO_COMPONENTE_PRATICA_SECUNDARIO_UFCD As String = "Estágio Formativo (UFCD)"
        Public Const DESCRICAO_COMPONENTE_PRATICA_SECUNDARIO_CRE As String = "Estágio Formativo (CRE)"

        ''' <summary>
        ''' ID_DISCIPLINA and ID_DISCIPLINA_UFCD hold the same value, 581, so either name refers to
        ''' the same subject, while the CRE variant is 858.
        ''' </summary>
        Public Const ID_DISCIPLINA As Integer = 581
        Public Const ID_DISCIPLINA_UFCD As Integer = 581
        Public Const ID_DISCIPLINA_CRE As Integer = 858

        ''' <summary>
        ''' A component can carry both the Basico and the Secundario flags. Subs defaults to an
        ''' empty list, so SelectMany in GetSubComponentes yields nothing for components without
        ''' sub-components, instead of failing.
        ''' </summary>
        Public Class Componente
            Public Property Id As Integer
            Public Property Description As String = ""
            Public Property Acores As Boolean
            Public Property Basico As Boolean
            Public Property Secundario As Boolean
            Public Property Subs As IEnumerable(Of SubComponente) = New List(Of SubComponente)

        End Class

        Public Class SubComponente
            Public Property Id As Integer
            Public Property Description As String = ""
        End Class

        Public Enum TipoEstatutoAluno
            <Description("MC » Medida corretiva")> MedidaCorrectiva = 1
            <Description("MR » Medida recuperação")> MedidaRecuperacao = 2
        End Enum

        ''' <summary>
        ''' This is the level returned by GetLevel for a level key, and it is compared against each
        ''' component's Basico and Secundario flags.
        ''' </summary>
        Private Class Level
            Public Property IsBasico As Boolean
            Public Property IsSecundario As Boolean
        End Class

        ''' <summary>
        ''' The catalogue is shared by all callers and is built only by Init; ComponentesLock
        ''' serialises that build.
        ''' </summary>
        Private Shared Componentes As List(Of Componente)
        Private Shared ReadOnly ComponentesLock As New Object()

        Private Shared Sub Init(anoLectivo As Integer)
            SyncLock ComponentesLock
            ' A list that already holds entries means an earlier call finished building it, so
            ' later calls return at once and add no duplicate entries.
            If Componentes IsNot Nothing AndAlso Componentes.Count > 0 Then Exit Sub

            Componentes = New List(Of Componente)

            ' One list instance is assigned to both basic vocational components (ids 3 and 104),
            ' so they return the same two sub-components.
            Dim subComponentes As New List(Of SubComponente)
            subComponentes.Add(New SubComponente() With {.Id = 1, .Description = DESCRICAO_COMPONENTE_VOCACIONAL})
            subComponentes.Add(New SubComponente() With {.Id = 2, .Description = DESCRICAO_COMPONENTE_PRATICA})

            'Básico
            Componentes.Add(New Componente() With {.Id = 1, .Description = "Geral", .Acores = False, .Basico = True, .Secundario = False})
            Componentes.Add(New Componente() With {.Id = 2, .Description = "Complementar", .Acores = False, .Basico = True, .Secundario = False})
            Componentes.Add(New Componente() With {.Id = 3, .Description = DESCRICAO_COMPONENTE_VOCACIONAL, .Acores = False, .Basico = True, .Secundario = False, .Subs = subComponentes})
            'Secundário
            Componentes.Add(New Componente() With {.Id = 4, .Description = "Formação Geral", .Acores = False, .Basico = False, .Secundario = True})
            Componentes.Add(New Componente() With {.Id = 5, .Description = "Formação Complementar", .Acores = False, .Basico = False, .Secundario = True})
            Componentes.Add(New Componente() With {.Id = 6, .Description = "Formação Vocacional", .Acores = False, .Basico = False, .Secundario = True})
            Componentes.Add(New Componente() With {.Id = 7, .Description = DESCRICAO_COMPONENTE_PRATICA_SECUNDARIO_UFCD, .Acores = False, .Basico = False, .Secundario = True})
            Componentes.Add(New Componente() With {.Id = 8, .Description = DESCRICAO_COMPONENTE_PRATICA_SECUNDARIO_CRE, .Acores = False, .Basico = False, .Secundario = True})

            '-- Açores --
            'Básico
            Componentes.Add(New Componente() With {.Id = 101, .Description = "Geral", .Acores = True, .Basico = True, .Secundario = False})
            Componentes.Add(New Componente() With {.Id = 102, .Description = "Complementar", .Acores = True, .Basico = True, .Secundario = False})
            ' Id 103 is flagged both basic and secondary, so it passes the level filter for either
            ' level.
            Componentes.Add(New Componente() With {.Id = 103, .Description = "Desenvolvimento Pessoal e Social/Mediação Escolar", .Acores = True, .Basico = True, .Secundario = True})
            Componentes.Add(New Componente() With {.Id = 104, .Description = DESCRICAO_COMPONENTE_VOCACIONAL, .Acores = True, .Basico = True, .Secundario = False, .Subs = subComponentes})
            'Secundário
            Componentes.Add(New Componente() With {.Id = 105, .Description = "Formação Geral", .Acores = True, .Basico = False, .Secundario = True})
            Componentes.Add(New Componente() With {.Id = 106, .Description = "Formação Complementar", .Acores = True, .Basico = False, .Secundario = True})
            Componentes.Add(New Componente() With {.Id = 107, .Description = "Formação Vocacional", .Acores = True, .Basico = False, .Secundario = True})
            Componentes.Add(New Componente() With {.Id = 108, .Description = DESCRICAO_COMPONENTE_PRATICA_SECUNDARIO_UFCD, .Acores = True, .Basico = False, .Secundario = True})
            End SyncLock

        End Sub


        ''' <summary>
        ''' A new service is created on each call. IsBasico is true when the key falls in either the
        ''' 2nd or the 3rd vocational cycle, and IsSecundario when it falls in the secondary one.
        ''' </summary>
        Private Shared Function GetLevel(pkNivelEnsino As Integer) As Level
            Dim service As New TurmaServiceNovoLayout,
                levels = service.VerificaNivel(pkNivelEnsino)
            Return New Level() With {.IsBasico = levels(NivelEnsino.Voc_2Ciclo) OrElse levels(NivelEnsino.Voc_3Ciclo),
                                     .IsSecundario = levels(NivelEnsino.Voc_Sec)}
        End Function


        Public Shared Function GetComponentes(acores As Boolean, anoLectivo As Integer, pkNivelEnsino As Integer) As IEnumerable(Of Componente)
            Init(anoLectivo)
            Dim level = GetLevel(pkNivelEnsino)

            ' The flags are compared for equality rather than tested for True. For a basic level
            ' (True, False), basic components pass on Basico and id 103 passes as well, while the
            ' secondary ones fail both tests because Basico False differs from True and Secundario
            ' True differs from False.
            Return Componentes.Where(Function(x) x.Acores = acores AndAlso (x.Basico = level.IsBasico OrElse x.Secundario = level.IsSecundario))
        End Function

        Public Shared Function GetSubComponentes(idComponente As Integer, anoLectivo As Integer) As IEnumerable(Of SubComponente)
            Init(anoLectivo)
            ' An unknown id, or a component without sub-components, gives an empty sequence.
            Return Componentes.Where(Function(x) x.Id = idComponente).SelectMany(Function(x) x.Subs)
        End Function

        Public Shared Function GetComponenteId(descricao As String, acores As Boolean, anoLectivo As Integer, pkNivelEnsino As Integer) As Integer
            Init(anoLectivo)
            Dim level = GetLevel(pkNivelEnsino),
                componente = Componentes.FirstOrDefault(Function(x) x.Description = descricao AndAlso x.Acores = acores AndAlso (x.Basico = level.IsBasico OrElse x.Secundario = level.IsSecundario))
            ' 0 marks that nothing matched, because no catalogue id is 0.
            If componente Is Nothing Then Return 0
            Return componente.Id
        End Function


        Public Shared Function GetComponenteVocacional(acores As Boolean, anoLectivo As Integer, pkNivelEnsino As Integer) As Componente
            Init(anoLectivo)
            Dim level = GetLevel(pkNivelEnsino),
                descricao = DESCRICAO_COMPONENTE_VOCACIONAL
            ' Secondary takes precedence, so a level flagged as both basic and secondary resolves
            ' to the UFCD estágio (id 7 or 108). Otherwise it resolves to "Vocacional" (id 3 or
            ' 104). After this choice only the description and the region are checked.
            If level.IsSecundario Then descricao = DESCRICAO_COMPONENTE_PRATICA_SECUNDARIO_UFCD
            Return Componentes.FirstOrDefault(Function(x) x.Description = descricao AndAlso x.Acores = acores
            )
        End Function


        Public Shared Function GetInicials(componente As String) As String
            If componente = "Formação Geral" Then
                Return "FG"
            ElseIf componente = "Formação Complementar" Then
                Return "FC"
            ElseIf componente = "Formação Vocacional" Then
                Return "FV"
            ElseIf componente.Contains("Estágio Formativo") Then
                Return "EF"
            End If
            Return ""
        End Function

        Public Shared Function GetIfFG(componente As String) As Boolean
            ' Each of these tests pairs the full description with the initials GetInicials
            ' produces for it.
            Return componente.IsIn("Formação Geral", "FG")
        End Function

        Public Shared Function GetIfFC(componente As String) As Boolean
            Return componente.IsIn("Formação Complementar", "FC")
        End Function

        Public Shared Function GetIfFV(componente As String) As Boolean
            Return componente.IsIn("Formação Vocacional", "FV")
        End Function

        Public Shared Function GetIfEF(componente As String) As Boolean
            Return componente.Contains("Estágio Formativo") OrElse componente = "EF"
        End Function

        Public Shared Function GetIfEF_CRE(componente As String) As Boolean
            ' Both substrings are required, and the bare initials "EF" never count as CRE.
            Return componente.Contains("Estágio Formativo") AndAlso componente.Contains("CRE")
        End Function

        Public Shared Function GetIfEF_UFCD(componente As String) As Boolean
            ' The bare initials "EF" are treated as UFCD, matching the default estágio that
            ' GetComponenteVocacional picks for secondary levels.
            Return (componente.Contains("Estágio Formativo") AndAlso componente.Contains("UFCD")) OrElse componente = "EF"
        End Function

        Public Shared Function GetAcronym(estatuto As TipoEstatutoAluno) As String
            ' The text is split on spaces and its first token is kept. With the Description
            ' attributes above, "MC » Medida corretiva" gives "MC".
            Dim inicials = Split(estatuto.GetDescription, " ")
            If inicials.Length < 1 Then Return ""
            Return inicials.First.Trim

        End Function

    End Class

End Namespace
