Imports InovarDal

Namespace InovarProfij

    ''' <summary>
    ''' The modules (UFCD) of the vocational courses, read from the MISI catalogue (DALMISI.Cursos_Ufcd)
    ''' by their ids, which the matrices' Fk_Modulo hold.
    ''' </summary>
    Public Class ModulosUFCDService

        ''' <summary>The catalogue records of the modules, by id; ids with no record are absent.</summary>
        Public Function DaHashModulosDoCursoByPKList(pksModulos As List(Of Integer)) As Dictionary(Of Integer, DALMISI.Cursos_Ufcd)
            Dim hash As New Dictionary(Of Integer, DALMISI.Cursos_Ufcd)
            If pksModulos Is Nothing OrElse pksModulos.Count = 0 Then Return hash
            Dim modulos = DALMISI.DB.Select().From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(pksModulos.Distinct()).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()
            For Each m As DALMISI.Cursos_Ufcd In modulos
                hash(m.Pk_Curso_Ufcd) = m
            Next
            Return hash
        End Function

        ''' <summary>The modules' names (Ufcd), by id; ids with no record are absent.</summary>
        Public Function GetDicModulos(pksModulos As List(Of Integer)) As Dictionary(Of Integer, String)
            Return DaHashModulosDoCursoByPKList(pksModulos).ToDictionary(Function(x) x.Key, Function(x) x.Value.Ufcd)
        End Function

    End Class

End Namespace
