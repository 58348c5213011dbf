Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' The teachers of every shift of the curricular offer (M_OfertaProfessor), active or not, each with
        ''' its shift and number; the callers keep the shift and the active ones they need.
        ''' </summary>
        Public Function DaListaProfessoresTurmaDisciplina(idOfertaCurricular As Integer) As List(Of BriteRix.DALDTOs.DTOProfessoresDaDisciplina)
            ' The inner join drops assignments whose shift row is missing, and the filter is on
            ' the shift's curricular offer. A professor assigned to two shifts of the offer
            ' therefore comes back as two rows.
            Dim dt As DataTable = DB.Select(OfertaProfessor.Pk_OfertaProfessorColumn.QualifiedName & " Pk_OfertaProfessor",
                                            OfertaProfessor.Fk_ProfessorColumn.QualifiedName & " Fk_Professor",
                                            OfertaProfessor.Fk_OfertaTurnoColumn.QualifiedName & " Fk_OfertaTurno",
                                            OfertaProfessor.InicioColumn.QualifiedName & " Inicio",
                                            OfertaProfessor.FimColumn.QualifiedName & " Fim",
                                            OfertaProfessor.ActivoColumn.QualifiedName & " Activo",
                                            OfertaTurno.NumeroColumn.QualifiedName & " Numero") _
                .From(OfertaProfessor.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(idOfertaCurricular) _
                .ExecuteDataSet().Tables(0)

            ' Names are fetched once, for the distinct professor keys, rather than once per row.
            Dim professores = UtilService.DaIdentProfs(DataTables.Distinct(dt, "Fk_Professor"))
            Dim lista As New List(Of BriteRix.DALDTOs.DTOProfessoresDaDisciplina)
            For Each dr As DataRow In dt.Rows
                ' A null Fk_Professor becomes 0 and is then looked up like any other key.
                Dim idProfessor = DataRows.Try(dr, "Fk_Professor", 0)
                ' A professor missing from the name map gets an empty name instead of raising an
                ' exception.
                Dim nome = If(professores.ContainsKey(idProfessor), professores(idProfessor).Nome, "")
                ' Null dates fall back to 1 January 1900, a null Activo falls back to False, and
                ' null keys or Numero fall back to 0.
                lista.Add(New BriteRix.DALDTOs.DTOProfessoresDaDisciplina(
                    DataRows.Try(dr, "Pk_OfertaProfessor", 0), idOfertaCurricular, idProfessor, nome,
                    DataRows.Try(Of Date)(dr, "Inicio", New Date(1900, 1, 1)),
                    DataRows.Try(Of Date)(dr, "Fim", New Date(1900, 1, 1)),
                    DataRows.Try(Of Boolean)(dr, "Activo", False),
                    DataRows.Try(dr, "Fk_OfertaTurno", 0),
                    DataRows.Try(dr, "Numero", 0)))
            Next
            ' The list keeps the row order of the query, which has no ORDER BY.
            Return lista
        End Function

    End Class
End Namespace
