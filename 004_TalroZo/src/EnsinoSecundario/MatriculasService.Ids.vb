Imports InovarDal

Namespace EnsinoSecundario
Partial Public Class MatriculasService

    ' The option groups of the three foreign languages, read from the option-group table by the abbreviation
    ' that DaDadosDisciplinasAluno appends to the subject's name (LEI, LEII, LEIII); -1 (no group) when absent.
    Private Shared ReadOnly Property ID_GRUPO_OPCAO_DISCIPLINAR_LEI_INGLES_DISCIPLINA As Integer
        Get
            Return IdGrupoOpcaoPelaAbreviatura("LEI")
        End Get
    End Property

    Private Shared ReadOnly Property ID_GRUPO_OPCAO_DISCIPLINAR_LEII_FRANCES_DISCIPLINA As Integer
        Get
            Return IdGrupoOpcaoPelaAbreviatura("LEII")
        End Get
    End Property

    Private Shared ReadOnly Property ID_GRUPO_OPCAO_DISCIPLINAR_LEIII_ESPANHOL_DISCIPLINA As Integer
        Get
            Return IdGrupoOpcaoPelaAbreviatura("LEIII")
        End Get
    End Property

    ' The secondary grade rows kept without a course ("semPk": special situation or re-entry) carry course 0,
    ' as the imported habilitations are stored (IOStudentGalmelio.Habilitations sets Fk_Curso = 0).
    Private Const ID_CURSO_OFICIAL_SECUNDARIO As Integer = 0

    Private Shared ReadOnly _gruposOpcao As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

    Private Shared Function IdGrupoOpcaoPelaAbreviatura(abreviatura As String) As Integer
        SyncLock _gruposOpcao
            Dim id As Integer
            If Not _gruposOpcao.TryGetValue(abreviatura, id) Then
                Dim g = DALMISI.DB.Select().From(DALMISI.GrupoOpcaoDisciplinar.Schema) _
                        .Where(DALMISI.GrupoOpcaoDisciplinar.Columns.Abreviatura).IsEqualTo(abreviatura) _
                        .ExecuteSingle(Of DALMISI.GrupoOpcaoDisciplinar)()
                id = If(g Is Nothing, -1, g.Pk_GrupoOpcaoDisciplinar)
                _gruposOpcao(abreviatura) = id
            End If
            Return id
        End SyncLock
    End Function

End Class
End Namespace
