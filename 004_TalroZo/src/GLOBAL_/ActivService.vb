' Translates activity codes into the code that applies for a given year. GetAtiv_Correta picks a
' per-code function. Each of these returns the original code for years before 2025 and a
' replacement code from 2025 on, and some use a further code after 2025. Codes 191 and 192 go
' through GetAtiv_EscolasArtistProfiss, so after 2025 the result also depends on the school number
' passed in. Any code without its own handling is returned unchanged.
Namespace GLOBAL_
Public Class ActivService

#Region "Ensino Básico - Departamento de Artes - 3 Ciclo DISCIPLINA: Ed. Artistica OU : Ed. Visual e Tecnológica"

    Public Shared Function GetAtiv_Correta(Ativ As Integer, Ano As Integer, NIFEscola As String) As Integer
        Select Case Ativ
            Case = 190
                Return GetAtiv_190(Ano)
            ' 509 is the 2025 result of GetAtiv_190, so it goes back through the same function;
            ' for example (509, 2026) gives 581 and (509, 2024) gives 190.
            Case = 509
                Return GetAtiv_190(Ano)
            Case = 191
                Return GetAtiv_191(Ano, NIFEscola)
            Case = 192
                Return GetAtiv_192(Ano, NIFEscola)
            Case = 197
                Return GetAtiv_197(Ano)
            ' 517 is the 2025 result of GetAtiv_197, so it is translated again the same way; for
            ' example (517, 2026) gives 568.
            Case = 517
                Return GetAtiv_197(Ano)
            Case = 198
                Return GetAtiv_198(Ano)
            Case = 199
                Return GetAtiv_199(Ano)
            ' Cases 193 to 196 have empty bodies, so they leave the Select and reach Return Ativ
            ' unchanged, just like any code that is not listed.
            Case =193
            Case =194
            Case =195
            Case =196
        End Select

        Return Ativ
    End Function

    ''' <summary>
    ''' Uses three year ranges: before 2025 gives 190, exactly 2025 gives 509, and any later year
    ''' gives 581.
    ''' </summary>
    Public Shared Function GetAtiv_190(Ano As Integer) As Integer
        If Ano < 2025 Then
            Return 190
        ElseIf Ano = 2025 Then
            Return 509
        Else
            Return 581
        End If
    End Function

    ''' <summary>
    ''' From 2025 on, this returns 510 for 2025 itself, because the helper returns its default for
    ''' years up to and including 2025; after that, the school number can turn the result into 574.
    ''' </summary>
    Public Shared Function GetAtiv_191(Ano As Integer, NIFEscola As String) As Integer
        If Ano < 2025 Then
            Return 191    'Prof. Especializado Artístico - Art. Performativas
        Else
            Return GetAtiv_EscolasArtistProfiss(510, NIFEscola, Ano)
        End If
    End Function

    Public Shared Function GetAtiv_192(Ano As Integer, NIFEscola As String) As Integer
        If Ano < 2025 Then
            Return 192      'Prof. Especializado Artístico - Art. Plásticas e Audiov.
        Else
            Return GetAtiv_EscolasArtistProfiss(510, NIFEscola, Ano)
        End If
    End Function

    ''' <summary>
    ''' Unlike GetAtiv_191 and GetAtiv_192, this returns a negative value instead of an activity
    ''' code for years before 2025.
    ''' </summary>
    Public Shared Function GetAtiv_191_192(Ano As Integer, NIFEscola As String) As Integer
        If Ano < 2025 Then
            Return -99    'emitiremos  um erro porque não temos de saber qual o campo a colocar a letiva
        Else
            Return GetAtiv_EscolasArtistProfiss(510, NIFEscola, Ano)
        End If
    End Function

    Public Shared Function GetAtiv_197(Ano As Integer) As Integer
        If Ano < 2025 Then
            Return 197
        ElseIf Ano = 2025 Then
            Return 517
        Else
            Return 568
        End If
    End Function

    ''' <summary>
    ''' Has a single cut-over at 2025 and no separate code for later years.
    ''' </summary>
    Public Shared Function GetAtiv_198(Ano As Integer) As Integer
        If Ano < 2025 Then
            Return 198
        Else
            Return 515
        End If
    End Function

    Public Shared Function GetAtiv_199(Ano As Integer) As Integer
        If Ano < 2025 Then
            Return 199
        Else
            Return 514
        End If
    End Function

#End Region


    Public Shared Function GetAtiv_957() As Integer
        Return 957
    End Function


    Public Shared Function GetAtiv_519(Ano As Integer) As Integer
        Return 519
    End Function


    ''' <summary>
    ''' For years up to and including 2025, this always returns AtivDefault. After that, each of the
    ''' four listed school numbers maps to 574, and any other value falls through to AtivDefault.
    ''' </summary>
    Private Shared Function GetAtiv_EscolasArtistProfiss(AtivDefault As Integer, NIFEscola As String, Ano As Integer) As Integer
        If (Ano <= 2025) Then
            Return AtivDefault
        End If

        Select Case NIFEscola
            Case "600041247"
                'Prof. Especializado Artístico - Art. Performativas
                Return 574

            Case "600023788"
                'Prof. Especializado Artístico - Art. Performativas
                Return 574

            Case "600021793"
                'Prof. Especializado Artístico - Art. Performativas
                Return 574

            Case "600003108"
                'Prof. Especializado Artístico - Art. Performativas
                Return 574
        End Select

        Return AtivDefault
    End Function
End Class
End Namespace
