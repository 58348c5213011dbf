' Resolves the appreciation synthesis for one enrolment and period. GetAllSinteses passes only
' Regular teaching on to GetSintese and returns Nothing for every other teaching type. GetSintese
' then picks the intercalar or the standard query on a fresh Sinteses object.
' SinteseEquipaPedagogica holds a difficulty and strategy text pair.
Imports i9.Services
Imports Newtonsoft
Imports Newtonsoft.Json

Namespace Consulta.Avaliacao
    Public Class SintesesHelper

        Public Function GetAllSinteses(ByVal matriculaId As Integer, ByVal turmaId As Integer, ByVal tipoEnsino As Enumeracoes.TiposEnsino, ByVal periodo As ConsultasService.Momento, intercalar As Boolean) As Sinteses.SinteseApreciacao

            If tipoEnsino = Enumeracoes.TiposEnsino.Profissional Then

            ElseIf tipoEnsino = Enumeracoes.TiposEnsino.Regular Then
                Return Me.GetSintese(matriculaId, turmaId, tipoEnsino, periodo, intercalar)
            End If

            Return Nothing
        End Function


        Public Function GetSintese(ByVal matriculaId As Integer, ByVal turmaId As Integer, ByVal tipoEnsino As Enumeracoes.TiposEnsino, ByVal periodo As ConsultasService.Momento, intercalar As Boolean) As Sinteses.SinteseApreciacao

            Dim sinteses As New Sinteses

            If tipoEnsino = Enumeracoes.TiposEnsino.Profissional Then

            End If
            If intercalar Then
                ' The intercalar query takes no class, so turmaId is ignored on this path.
                Return sinteses.GetSinteseIntercalar(matriculaId, tipoEnsino, periodo)
            Else
                Return sinteses.GetSintese(matriculaId, turmaId, tipoEnsino, periodo)

            End If
        End Function

        Public Class SinteseEquipaPedagogica
            ''' <summary>
            ''' Both texts start as empty strings, so a new instance never exposes Nothing.
            ''' </summary>
            Public Sub New()
                Dificuldade = ""
                Estrategia = ""
            End Sub
            Public Property Dificuldade As String
            Public Property Estrategia As String
        End Class

    End Class
End Namespace
