Namespace DALDTOs
Partial Public Class DTONotaAlineaSinteseAlunoDisciplina

    ''' <summary>The subject of the grade line: PK_Disciplina under the name the vocational reports use.</summary>
    Public Property Fk_Disciplina As Integer
        Get
            Return PK_Disciplina
        End Get
        Set(value As Integer)
            PK_Disciplina = value
        End Set
    End Property

    ''' <summary>The option group of the grade line: PK_GrupoOpcaoDisciplinar under the name the vocational reports use.</summary>
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Get
            Return PK_GrupoOpcaoDisciplinar
        End Get
        Set(value As Integer)
            PK_GrupoOpcaoDisciplinar = value
        End Set
    End Property

End Class
End Namespace
