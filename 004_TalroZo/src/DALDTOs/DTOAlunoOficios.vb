Namespace DALDTOs
''' <summary>
''' Student and guardian data for one official letter.
''' </summary>
Public Class DTOAlunoOficios

    Public Property IdAluno As Integer
    Public Property NomeAluno As String
    ''' <summary>
    ''' IdEE, NomeEE, ResidenciaEE and idCPEE mirror the student's fields for the guardian, so one
    ''' object carries both parties.
    ''' </summary>
    Public Property IdEE As Integer
    Public Property NomeEE As String

    Public Property ResidenciaAluno As String
    Public Property ResidenciaEE As String
    Public Property NumeroProcesso As Integer
    ''' <summary>
    ''' idCPaluno and idCPEE are both Integer, so a call that swaps their arguments still compiles
    ''' with no error.
    ''' </summary>
    Public Property idCPaluno As Integer
    Public Property idCPEE As Integer

    ''' <summary>
    ''' idMatricula and NumeroOrdem are stored as given, with no range or zero check here.
    ''' </summary>
    Public Property idMatricula As Integer
    Public Property NumeroOrdem As Integer

    ''' <summary>
    ''' The argument order differs from the property order: idCPee comes before idCPaluno.
    ''' </summary>
    Sub New(idaluno As Integer, nomealuno As String, idee As Integer, nomeEE As String, residenciaaluno As String, residenciaee As String, numeroProcesso As Integer, idCPee As Integer, idCPaluno As Integer, idMatricula As Integer, NumeroOrdem As Integer)
        Me.IdAluno = idaluno
        Me.NomeAluno = nomealuno
        Me.IdEE = idee
        Me.NomeEE = nomeEE
        Me.ResidenciaAluno = residenciaaluno
        Me.ResidenciaEE = residenciaee
        Me.NumeroProcesso = numeroProcesso
        Me.idCPEE = idCPee
        Me.idCPaluno = idCPaluno
        Me.idMatricula = idMatricula
        ' Each parameter hides the property it sets, since VB ignores case, so Me. is what makes
        ' every assignment target the property.
        Me.NumeroOrdem = NumeroOrdem
    End Sub


End Class
End Namespace
