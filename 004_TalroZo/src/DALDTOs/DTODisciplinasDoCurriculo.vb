' Carries one subject of a curriculum matrix as a plain data holder, and a derived class adds
' fields for a specific year. The derived constructor first passes the shared values to the base
' constructor and then fills its own three properties. Every property of both classes is therefore
' set by the end of construction.
Namespace DALDTOs
Public Class DTODisciplinasDoCurriculo

    Public Property Pk_MatrizCurricular As Integer
    Public Property NomeDisciplina As String
    Public Property Activo As Boolean
    Public Property GrupoOpcaoDisciplinar As String
    Public Property NomeReduzido As String
    Public Property Sigla As String
    Public Property PK_Disciplina As Integer
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property OrdemDisciplina As Integer
    Public Property AEC As Boolean

    Public Sub New(idMatrizCurricular As Integer, _
                   disciplina As String, _
                   disciplinaActiva As Boolean, _
                   god As String, _
                   reduzido As String, _
                   sigla As String, _
                   pkDisciplina As Integer,
                   fkgrupoopcaodisciplinar As Integer, ordem As Integer, aec As Boolean)
        Pk_MatrizCurricular = idMatrizCurricular
        NomeDisciplina = disciplina
        Activo = disciplinaActiva
        GrupoOpcaoDisciplinar = god
        NomeReduzido = reduzido
        ' Me. is needed because Visual Basic ignores case, so the parameter sigla hides the
        ' property Sigla. A bare Sigla = sigla would assign the parameter to itself and leave the
        ' property empty. The same applies to AEC here and to MostrarNaPauta below.
        Me.Sigla = sigla
        PK_Disciplina = pkDisciplina
        FK_GrupoOpcaoDisciplinar = fkgrupoopcaodisciplinar
        OrdemDisciplina = ordem
        Me.AEC = aec

    End Sub

End Class


''' <summary>
''' Adds a year key, a display flag and a type key to the curriculum subject. The order value
''' reaches the base through MyBase.New and is then assigned again here with the same number.
''' </summary>
Public Class DTODisciplinasDoAnoDoCurriculo
    Inherits DTODisciplinasDoCurriculo

    Public Property FK_Ano As Integer
    Public Property MostrarNaPauta As Boolean
    Public Property FK_TipoDisciplina As Integer

    Public Sub New(idMatrizCurricular As Integer, idAno As Integer, disciplina As String, disciplinaActiva As Boolean, god As String, reduzido As String, sigla As String, pkDisciplina As Integer, fkgrupoopcaodisciplinar As Integer, fktipodisciplina As Integer, Ordem As Integer, MostrarNaPauta As Boolean, aec As Boolean)
        MyBase.New(idMatrizCurricular, disciplina, disciplinaActiva, god, reduzido, sigla, pkDisciplina, fkgrupoopcaodisciplinar, Ordem, aec)
        FK_Ano = idAno
        OrdemDisciplina = Ordem
        Me.MostrarNaPauta = MostrarNaPauta
        FK_TipoDisciplina = fktipodisciplina
    End Sub

End Class
End Namespace
