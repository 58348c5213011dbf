' Finds optional modules a class could still take and links chosen ones to it. GetModulosEmFalta
' narrows a candidate list by exclusion, and SaveModulos stores the DTOs it returns, or any
' subset, as class-module records.
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports MilaLia.Core.Extensions.Collections

Namespace EducacaoFormacaoAdultos
Public Class RecuperacaoDeModulos

    Public Function GetModulosEmFalta(ByVal idTurma As Integer) As List(Of TalroZo.DALDTOs.DTOUnidadesOpcionais)
        Dim lstDTO As New List(Of TalroZo.DALDTOs.DTOUnidadesOpcionais)
        ' The class is read first because its IdTipologia selects the course whose option flag and
        ' module list are used below.
        Dim turmaEfa = InovarDal.DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)
        Dim curso = New InovarDal.DALEducacaoFormacaoAdultos.Curso(turmaEfa.IdTipologia)

        'modulos opcionais
        If (curso.Opcoes = True) Then
            Dim lstTurmaModulos = InovarDal.DataAcessFactorys.EFAFactory.GetModulosTurmaByIdTurma(idTurma)
            ' Candidates are every module with Fk_Nivel equal to 4, not limited to this course.
            Dim lstModulosOp = (New ModuloCollection()).Where(Modulo.Columns.Fk_Nivel, 4).Load().ToList
            Dim allMods = (New EFAService()).DaModulosPorCurso(turmaEfa.IdTipologia)
            Dim idsOpcionais As IEnumerable(Of Integer) = lstTurmaModulos.Select(Function(x) x.IdModuloEscolar).Distinct
            Dim idsTodos As IEnumerable(Of Integer) = allMods.Select(Function(x) x.Pk_Modulo).Distinct

            ' A candidate stays only if neither step removes it; e.g. candidates 7, 8, 9 with
            ' class module 7 and course module 9 leave only 8.
            lstModulosOp.RemoveAll(Function(m) m.Pk_Modulo.IsIn(idsOpcionais.ToArray()))
            lstModulosOp.RemoveAll(Function(m) m.Pk_Modulo.IsIn(idsTodos.ToArray()))

            For Each mOp In lstModulosOp
                lstDTO.Add(New TalroZo.DALDTOs.DTOUnidadesOpcionais With {
                        .Pk_Modulo = mOp.Pk_Modulo,
                        .CodigoDesignativo = mOp.CodigoDesignativo,
                        .CargaHoraria = mOp.CargaHoraria
                })
            Next
            Return lstDTO
        Else
            Return lstDTO
        End If
    End Function

    Public Sub SaveModulos(ByVal idTurma As Integer, ByVal modulos As List(Of TalroZo.DALDTOs.DTOUnidadesOpcionais))
        ' Each DTO is saved as its own new TurmaModulo; nothing here skips modules already linked,
        ' and an empty list saves nothing.
        For Each dtoFalta In modulos
            Dim tm As New InovarDal.EFAOrmModel.TurmaModulo()
            tm.IdModuloEscolar = dtoFalta.Pk_Modulo
            tm.IdTurma = idTurma
            InovarDal.DataAcessFactorys.EFAFactory.Save(tm)
        Next
    End Sub
End Class
End Namespace
