' Carries seven discipline values, including a Componente, keys, two name strings and a Double
' CargaHoraria. The constructor copies them into auto-properties, and the Partial declaration
' allows further members elsewhere.
Namespace DALDTOs
    Partial Public Class DTODisciplinaECategoriaProfij

        ''' <summary>
        ''' The underscore prefix keeps each parameter distinct from its same-named property,
        ''' because Visual Basic ignores case.
        ''' </summary>
        Public Sub New(ByVal _componente As TalroZo.InovarProfij.Componente, ByVal _pkDisciplina As Int32, ByVal _disciplina As String, ByVal _fkAno As Integer, ByVal _disciplinaExtenso As String, ByVal _carga As Double, ByVal _fkGrupoOpcaoDisciplinar As Integer)
            Me.Componente = _componente
            Me.PK_Disciplina = _pkDisciplina
            Me.Disciplina = _disciplina
            Me.FK_Ano = _fkAno
            Me.DisciplinaExtenso = _disciplinaExtenso
            Me.CargaHoraria = _carga
            Me.FK_GrupoOpcaoDisciplinar = _fkGrupoOpcaoDisciplinar
        End Sub

        Public Property Componente As InovarProfij.Componente
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String
        Public Property FK_Ano As Integer
        Public Property DisciplinaExtenso As String
        Public Property CargaHoraria As Double
        Public Property FK_GrupoOpcaoDisciplinar As Integer
    End Class
End Namespace
