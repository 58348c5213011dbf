' Declares data-only classes nested inside TurmaService, which carry values about disciplines,
' modules, offers, teachers and year groups between that class's members. Only AnoTurmas has
' behaviour: it builds an uppercase display name from two of its fields.
Namespace EnsinoBasico
    Partial Public Class TurmaService

#Region "DTOs"

        ''' <summary>
        ''' Its string properties start as empty strings, so readers get "" rather than Nothing
        ''' unless Nothing is assigned explicitly.
        ''' </summary>
        Class DTODisciplinaModuloDaTurma
            Public Property PK_Turma As Integer
            Public Property PK_Disciplina As Integer
            Public Property PK_GrupoOpcaoDisciplinar As Integer
            Public Property PK_MatrizCurricular As Integer
            Public Property PK_OfertaCurricular As Integer
            Public Property PK_OfertaTurno As Integer
            Public Property Turno As Integer
            Public Property Disciplina As String = ""
            Public Property SiglaDisciplina As String = ""
            Public Property PK_MatrizModuloVocacional As Integer
            Public Property NumeroModulo As Integer
            Public Property ModuloVocacional As String = ""
            Public Property Ordem As Integer
        End Class

        Public Class DisciplinaTurma
            Public Property PK_Disciplina As Integer
            Public Property PK_GrupoOpcaoDisciplinar As Integer
            Public Property PK_OfertaCurricular As Integer
            Public Property PK_OfertaTurno As Integer
            Public Property PK_TipoDisciplina As Integer
            Public Property Turno As Integer
            ''' <summary>
            ''' Unlike the matching property in DTODisciplinaModuloDaTurma, this one has no
            ''' initializer, so it stays Nothing until it is set.
            ''' </summary>
            Public Property Disciplina As String
        End Class

        Public Class DisciplinasTurmas
            Public Property IDOferta As Integer
            Public Property Nome As String

            Public Property MostraNaImpressao As Boolean
        End Class

        Public Class ActividadeLectivaProfessor
            Public Property ProfessorId As Integer
            Public Property Professor As String
            Public Property DataInicio As Date
            Public Property DataTermo As Date
        End Class

        ''' <summary>
        ''' Declared Private, so only code inside TurmaService can create or use it.
        ''' </summary>
        Private Class AnoTurmas
            Public Property Pk_Turma As Integer
            Public Property DesignacaoTurma As String
            Public Property NomeReduzidoParaTurma As String
            Public Property Fk_Ano As Integer

            ''' <summary>
            ''' Joins the short name and the designation with one space, then uppercases the result,
            ''' so "5º" and "b" give "5º B". The &amp; operator treats Nothing as an empty string,
            ''' so a missing short name still leaves a leading space, as in " B".
            ''' </summary>
            Public Function GetNome() As String
                Return (NomeReduzidoParaTurma & " " & DesignacaoTurma).ToUpper
            End Function
        End Class


#End Region


    End Class
End Namespace
