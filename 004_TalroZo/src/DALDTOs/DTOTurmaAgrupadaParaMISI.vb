' Pairs a principal class's key and name with the list of DTOTurmas grouped under it.
Imports System.Collections.Generic

Namespace DALDTOs

    Public Class DTOTurmaAgrupadaParaMISI

        Private _PK_TurmaPrincipal As Integer
        Property PK_TurmaPrincipal() As Integer
            Get
                Return _PK_TurmaPrincipal
            End Get
            Set(ByVal value As Integer)
                _PK_TurmaPrincipal = value
            End Set
        End Property

        Private _Nome_TurmaPrincipal As String
        Property Nome_TurmaPrincipal() As String
            Get
                Return _Nome_TurmaPrincipal
            End Get
            Set(ByVal value As String)
                _Nome_TurmaPrincipal = value
            End Set
        End Property

        ''' <summary>
        ''' The constructor and setter store the caller's list reference, so later changes to that
        ''' list show through here. A Nothing list stays Nothing.
        ''' </summary>
        Private _Turmas_Agrupadas As List(Of DTOTurmas)
        Public Property Turmas_Agrupadas() As List(Of DTOTurmas)
            Get
                Return _Turmas_Agrupadas
            End Get
            Set(ByVal value As List(Of DTOTurmas))
                _Turmas_Agrupadas = value
            End Set
        End Property

        Public Sub New(PKTurmaPrincipal As Integer, NomeTurmaPrincipal As String, TurmasAgrupadas As List(Of DTOTurmas))
            Me._PK_TurmaPrincipal = PKTurmaPrincipal
            Me._Nome_TurmaPrincipal = NomeTurmaPrincipal
            Me._Turmas_Agrupadas = TurmasAgrupadas
        End Sub
    End Class

End Namespace
