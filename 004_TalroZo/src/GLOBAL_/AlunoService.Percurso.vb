Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>
        ''' The student's school path with its teaching mode: the regular enrolments (DaListaPercursoEscolarAluno) and,
        ''' with temProfissional, the vocational ones (009's reading, under the vocational school's name), whose year
        ''' is named 1 to 3 with anoCurricular123, else 10 to 12 (BriteRix's GetDescricaoAnoCurricular); by school year.
        ''' </summary>
        Public Function DaListaPercursoEscolarAluno(pkAluno As Integer, temProfissional As Boolean, nomeEscolaProfissional As String, anoCurricular123 As Boolean) As List(Of TalroZo.DALDTOs.DTOPercursoEscolarAluno)
            Dim converte = Function(p As BriteRix.DALDTOs.DTOPercursoEscolarAluno, modalidade As ModalidadeDeEnsino, anoCurricular As String) _
                New TalroZo.DALDTOs.DTOPercursoEscolarAluno(p.PK_PercursoEscolarAluno, p.FK_Aluno, p.FK_NivelEscolar, p.Nivel_Escolar, p.FK_AnoEscolar, anoCurricular,
                                                            p.AnoLectivo_Inteiro, p.AnoLectivo_Texto, p.Nome_Escola, p.Registo_Manual, p.FK_Turma, p.FK_Matricula,
                                                            "", 0, 0, "", Nothing, modalidade)
            Dim lista = DaListaPercursoEscolarAluno(pkAluno).Select(Function(p) converte(p, ModalidadeDeEnsino.Regular, p.Ano_Curricular)).ToList()
            If temProfissional Then
                Dim profissional = New BriteRix.DAL.AlunoService().DaListaPercursoEscolarAluno_Profissional(pkAluno, nomeEscolaProfissional, New List(Of BriteRix.DALDTOs.DTOPercursoEscolarAluno))
                lista.AddRange(profissional.Select(Function(p) converte(p, ModalidadeDeEnsino.Profissional, BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(p.FK_AnoEscolar, anoCurricular123))))
            End If
            Return lista.OrderBy(Function(p) p.AnoLectivo_Inteiro).ThenBy(Function(p) p.FK_AnoEscolar).ToList()
        End Function

    End Class
End Namespace
