' Carries one discipline's grade or paragraph result for a student, together with its synthesis,
' attendance and option-group data; the constructor fills the first ten properties.
Namespace DALDTOs
Partial Public Class DTONotaAlineaSinteseAlunoDisciplina
 
    Public Property PK_Disciplina As Integer
    Public Property FK_Alinea As Integer
    Public Property Valor As String
    Public Property Descricao As String
    Public Property IsNota As Boolean
    Public Property Sintese As String
    Public Property PK_LinhaMatriculaNota As Integer
    Public Property NaoFrequenta As Boolean
    Public Property PK_GrupoOpcaoDisciplinar As Integer
    Public Property NotaPositiva As Boolean

    ''' <summary>
    ''' The constructor never sets NotaFantasia, NotaIsAlinea, AlineaValor or AlineaDescricao, so
    ''' they start as Nothing or False until the caller assigns them.
    ''' </summary>
    Public Property NotaFantasia As String
    Public Property NotaIsAlinea As Boolean
    Public Property AlineaValor As String
    Public Property AlineaDescricao As String
    ''' <summary>
    ''' Arguments map one-to-one, in order, onto the properties above; swapping two Integer or
    ''' Boolean arguments still compiles but stores data in the wrong fields.
    ''' </summary>
    Public Sub New(pkDisciplina As Integer, fkAlinea As Integer, valor As String, descricao As String, isNota As Boolean, sintese As String, pkLinhaMatriculaNota As Integer, naoFrequenta As Boolean, pkGrupoOpcaoDisciplinar As Integer, notaPositiva As Boolean)
        Me.PK_Disciplina = pkDisciplina
        Me.FK_Alinea = fkAlinea
        Me.Valor = valor
        Me.Descricao = descricao
        Me.IsNota = isNota
        Me.Sintese = sintese
        Me.PK_LinhaMatriculaNota = pkLinhaMatriculaNota
        Me.NaoFrequenta = naoFrequenta
        Me.PK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar
        Me.NotaPositiva = notaPositiva
    End Sub
End Class
End Namespace
