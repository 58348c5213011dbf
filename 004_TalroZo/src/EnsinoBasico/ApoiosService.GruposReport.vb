Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class ApoiosService

        ''' <summary>
        ''' Every student of a support group in the school year (support file and class of that year),
        ''' with the sessions given and the absences counted in the file's dates, the year named as the
        ''' reports show it ("5º").
        ''' </summary>
        Public Function CarregarListaDtoAlunosGuposReport(ByVal anoLectivo As Integer) As List(Of DALDTOs.dtoAlunosGrupos)
            Dim sql As String = DaQueryBaseParaFazerDtoGrupos() &
                " WHERE " & FichaApoio.AnoLectivoColumn.QualifiedName & " = @anoLectivo" &
                " AND " & Turma.AnoLectivoColumn.QualifiedName & " = @anoLectivo"
            Dim tabela As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql,
                                                         MilaLia.Core.SQL.Parameter("anoLectivo", anoLectivo))
            Return FazerDtoGruposCommon(tabela, anoLectivo, True)
        End Function

    End Class
End Namespace
