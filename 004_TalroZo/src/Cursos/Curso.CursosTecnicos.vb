Namespace Cursos

    Partial Public Class Curso

        ' The ten technical courses whose subjects are named by Curso.Disciplina's members join the list.
        Private Sub AcrescentaCursosTecnicos(l As List(Of Curso))
            ' These ten follow the twenty-six courses listed inline in ListaCursosTecnicos, and
            ' that position carries into ListaCursos, into CursosByListOfIDs results and into
            ' CursoByID's first-match search. This body is also what gives that call any effect,
            ' since Visual Basic drops calls to a partial method that has no body.
            l.AddRange({CursoTecnicoAgroAlimentarAgriculturaPescasIndustriasAlimentares.Instance, CursoTecnicoComunicacaoSocialComunicacaoInformacao.Instance,
                        CursoTecnicoDesenhadorProjectistaConstrucaoCivil.Instance, CursoTecnicoElectronicaIndustrialElectricidadeElectronicaTelecomunicacoes.Instance,
                        CursoTecnicoGestaoAgricolaAgriculturaPescaIndustriasAlimentares.Instance, CursoTecnicoGestaoEmpresarialAdministracaoServicos.Instance,
                        CursoTecnicoObrasConstrucaoCivilConstrocaoCivil.Instance, CursoTecnicoProducaoAnimalAgriculturaPescasIndustriasAlimentares.Instance,
                        CursoTecnicoProducaoVegetalAgricultura.Instance, CursoTecnicoRecursosFlorestaisAgriculturaPescasIndustriasAlimentares.Instance})
        End Sub

    End Class

End Namespace
