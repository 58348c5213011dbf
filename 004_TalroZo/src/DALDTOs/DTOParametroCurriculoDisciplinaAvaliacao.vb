' Holds one evaluation line for a matricula: the area, the parameter, the grade given to that
' parameter and the grade for the area. Two constructors exist. The shorter one forwards to the
' full one with AppItem.Profissional, so omitting the app never leaves App unset.
Imports MilaLia.Core.Shared

Namespace DALDTOs
Partial Public Class DTOParametroCurriculoDisciplinaAvaliacao

    Public Property PK_LinhaMatriculaNota As Integer
    Public Property Area As String
    Public Property Parametro As String
    Public Property Nota As String
    Public Property NotaArea As String
    ''' <summary>
    ''' Neither constructor sets Sintese, so it keeps this initial empty string unless a caller
    ''' assigns it.
    ''' </summary>
    Public Property Sintese As String = ""

    Public Property App As AppItem

    ''' <summary>
    ''' Use the six-argument overload to record an app other than AppItem.Profissional.
    ''' </summary>
    Public Sub New(ByVal pkLinhaMatriculaNota As Integer,
                   ByVal area As String,
                   ByVal parametro As String,
                   ByVal nota As String,
                   ByVal notaArea As String)
        Me.New(pkLinhaMatriculaNota, area, parametro, nota, notaArea, AppItem.Profissional)

    End Sub
    Public Sub New(ByVal pkLinhaMatriculaNota As Integer,
                   ByVal area As String,
                   ByVal parametro As String,
                   ByVal nota As String,
                   ByVal notaArea As String,
                   ByVal app As AppItem)
        ' The other parameters shadow their properties because VB ignores case, so they are
        ' written through Me. This key needs no Me. because the underscore makes the property name
        ' differ from the parameter.
        PK_LinhaMatriculaNota = pkLinhaMatriculaNota
        Me.Area = area
        Me.Parametro = parametro
        Me.Nota = nota
        Me.NotaArea = notaArea
        Me.App = app

    End Sub
End Class
End Namespace
