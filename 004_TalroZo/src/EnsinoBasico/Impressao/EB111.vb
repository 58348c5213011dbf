' Provides shared lookups used when printing pedagogical-team minutes: they map a team to its
' class ids and attached file ids, map a class back to its teams, and turn file ids and class ids
' into display strings. Each query is one select on a single table built with the fluent query
' builder; it is executed, and the first result table plus the selected column's name are handed
' to DataTables.Distinct to produce the returned list. The functions keep no state and can be
' called in any order. The id lists from some are shaped to feed others, such as file ids into
' GetDescricaoFicheirosAta and class ids into DaNomeTurmasECursos.
Imports DalEB = InovarDal.DALENSINOBASICO
Imports DalImagens = InovarDal.DALIMAGENS

Namespace EnsinoBasico.Impressao
Public Class EB111

    'Serviço para trazer os ids de turma de um dado Equipa pedagogica de actas turma. 
    Public Shared Function GetIdsTurmasEquipaPedagogica(pkEquipa As Integer) As List(Of Integer)
        ' Reads only Fk_Turma from link rows whose Fk_EquipaPedagogicaActas equals pkEquipa; the
        ' column name given to Distinct must match the selected column.
        Return MilaLia.Core.Extensions.Data.DataTables.Distinct(DalEB.DB.Select(DalEB.EquipaPedagogicaActasTurma.Columns.Fk_Turma) _
                                                                   .From(DalEB.EquipaPedagogicaActasTurma.Schema) _
                                                                   .Where(DalEB.EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas).IsEqualTo(pkEquipa) _
                                                                   .ExecuteDataSet().Tables(0), "Fk_Turma")
    End Function

    'Serviço para obter os ids dos ficheiros de uma dada equipa pedagógica de actas
    Public Shared Function GetIdsFicheirosEquipaPedActas(idEquipaPedagogicaAtas As Integer) As List(Of Integer)
        ' Filters the team-file link table by team id and keeps only the file ids.
        Return MilaLia.Core.Extensions.Data.DataTables.Distinct(DalEB.DB.Select(DalEB.EquipaPedagogicaAtasFicheiro.Columns.Fk_FicheirosEquipaPedagogicaActas) _
                                                                   .From(DalEB.EquipaPedagogicaAtasFicheiro.Schema) _
                                                                   .Where(DalEB.EquipaPedagogicaAtasFicheiro.Columns.Fk_EquipaPedagogicaAta).IsEqualTo(idEquipaPedagogicaAtas) _
                                                                   .ExecuteDataSet().Tables(0), "Fk_FicheirosEquipaPedagogicaActas")

    End Function

    'Serviço para obter o número de cada ficheiro juntamente com a descrição
    Public Shared Function GetDescricaoFicheirosAta(idsFicheirosEquipaPedActas As List(Of Integer)) As List(Of String)

        ' The label is built in SQL by casting the number to nvarchar and joining it to the
        ' description, so number 3 with description "Ata final" gives "3 - Ata final". It is
        ' aliased DescricaoCompleta so it can be read back by that name, and rows are ordered by
        ' number before the list is taken.
        Return MilaLia.Core.Extensions.Data.DataTables.Distinct(Of String)(DalImagens.DB.Select("cast(" & DalImagens.FicheirosEquipaPedagogicaActa.Columns.Numero & " as nvarchar) + ' - ' + " & DalImagens.FicheirosEquipaPedagogicaActa.Columns.Descricao & " AS DescricaoCompleta") _
                                                                              .From(DalImagens.FicheirosEquipaPedagogicaActa.Schema) _
                                                                              .Where(DalImagens.FicheirosEquipaPedagogicaActa.Columns.Pk_FicheirosEquipaPedagogicaActas).In(idsFicheirosEquipaPedActas) _
                                                                              .OrderAsc(DalImagens.FicheirosEquipaPedagogicaActa.Columns.Numero) _
                                                                              .ExecuteDataSet().Tables(0), "DescricaoCompleta")

    End Function


    ''' <summary>
    ''' Returns two lists built in the order of idsTurma: Item1 holds each class name with its year,
    ''' and Item2 holds the same name followed by " - " and the course name.
    ''' </summary>
    Public Shared Function DaNomeTurmasECursos(idsTurma As List(Of Integer)) As Tuple(Of List(Of String), List(Of String))

        Dim nomesTurma = New List(Of String)()
        Dim nomesCursos = New List(Of String)()

        idsTurma.ForEach(Sub(idTurma As Integer)
                             ' New service instances are created for every id, so each class costs
                             ' two separate lookups.
                             Dim nomeTurma As String = New TurmaService().DaNomeTurmaComAno(idTurma, False)
                             nomesTurma.Add(nomeTurma)
                             nomesCursos.Add(nomeTurma & " - " & New CurriculosService().DaNomeCursoDaTurma(idTurma))
                         End Sub)

        Return Tuple.Create(nomesTurma, nomesCursos)

    End Function

    Public Shared Function GetIdsEquipaPedagogicaAtasTurma(idTurma As Integer) As List(Of Integer)

        ' Works in the opposite direction to GetIdsTurmasEquipaPedagogica on the same link table:
        ' it filters by Fk_Turma and returns team ids.
        Return MilaLia.Core.Extensions.Data.DataTables.Distinct(DalEB.DB.Select(DalEB.EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas) _
                                                                   .From(DalEB.EquipaPedagogicaActasTurma.Schema) _
                                                                   .Where(DalEB.EquipaPedagogicaActasTurma.Columns.Fk_Turma).IsEqualTo(idTurma) _
                                                                   .ExecuteDataSet().Tables(0), "Fk_EquipaPedagogicaActas")

    End Function

End Class
End Namespace
