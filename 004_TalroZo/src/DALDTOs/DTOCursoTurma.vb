' Carries a course's data for a class: course key, teaching level key, start and end school years,
' internal code and director teacher id, all set by the constructor. Nome is computed on every
' read. It asks TurmaServiceNovoLayout which levels FK_NivelEnsino matches, then returns either
' the course name or the decree-law text.
Imports TalroZo.EnsinoBasico


Namespace DALDTOs
Public Class DTOCursoTurma
    Private _DecretoLei As String
    Private _NomeCurso As String
    Public Property PK_Curso As Integer
    Public Property FK_NivelEnsino As Integer
    Public Property AnoLectivoInicio As Integer
    Public Property AnoLectivoTermo As Integer
    Public Property CodigoInterno As Integer
    Public Property ProfDirectorCursoId As Integer

    Public ReadOnly Property Nome As String
        Get
            ' A new service is built on each read, so the result follows the current
            ' FK_NivelEnsino even if that property changed after construction.
            Dim turmaService As New TurmaServiceNovoLayout()
            ' _FK_NivelEnsino is the backing field of the FK_NivelEnsino auto-property. The result
            ' is indexed by NivelEnsino values, and each entry acts as a Boolean.
            Dim bRet = turmaService.VerificaNivel(_FK_NivelEnsino)
            If bRet(NivelEnsino.Vocacional) OrElse bRet(NivelEnsino.CEF) Then
                Return _NomeCurso
            Else
                ' Any level other than Vocacional or CEF falls through to the decree-law string,
                ' even when that string is empty.
                Return _DecretoLei
            End If
        End Get
    End Property

    Public Sub New(pkcurso As Integer, decretolei As String, nome As String, pknivelensino As Integer, anoLectivoInicio As Integer, anoLectivoFim As Integer, codInterno As Integer, profDirectorCursoId As Integer)
        _DecretoLei = decretolei
        _NomeCurso = nome
        Me.PK_Curso = pkcurso
        Me.FK_NivelEnsino = pknivelensino
        Me.AnoLectivoInicio = anoLectivoInicio
        Me.AnoLectivoTermo = anoLectivoFim
        Me.CodigoInterno = codInterno
        Me.ProfDirectorCursoId = profDirectorCursoId
    End Sub


End Class
End Namespace
