' Builds an editable ordering of a course's subjects from the curriculum rows of its official
' course, which is the course with the same Codigo_Interno and CursoOficial set to 1. Each
' official row is paired with the course's own row for the same subject, option group and subject
' type. The course's remaining rows that have no subject-type row are then appended. GetOrdem
' returns these as Disciplina records. Save writes each record's Ordem back to every row it
' references. A record id of 0 means no row.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoSecundario
Imports SubSonic
Public Class OrdenacaoDisciplinas
    ''' <summary>
    ''' One line of the ordering list. IdMatrizOficial is the official curriculum row's key and
    ''' IdMatriz the course's own row's key, each 0 when there is no such row.
    ''' </summary>
    Public Class Disciplina
        Property IdMatrizOficial As Integer
        Property IdMatriz As Integer
        Property Disciplina As String
        Property Grupo As String
        Property GrupoComp As String
        Property Componente As String
        Property Ordem As Integer
        Property Ajustado As Boolean
    End Class

    ''' <summary>
    ''' Returns an empty list when no official course matches. Otherwise official rows come first in
    ''' load order, followed by unpaired local rows.
    ''' </summary>
    Public Shared Function GetOrdem(ByVal pkCurso As Integer) As List(Of Disciplina)
        Dim selecoes As New List(Of Disciplina)
        Dim lst As List(Of MatrizCurricular)
        Dim oCurso = New Curso(pkCurso)
        Dim lstCursoAssociados = New MatrizCurricularCollection().Where(MatrizCurricular.Columns.Fk_Curso, pkCurso).Load().GetList()
        Dim lstTipoDisciplina = New CorrespondenciaTipoDisciplinasSecundarioCollection().Where(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, Comparison.In, (From x In lstCursoAssociados Select x.Pk_MatrizCurricular).ToList()).Load().GetList()
        ' If several official courses share the internal code, only the first returned is used.
        Dim oCursoOficial = GalmelioDal.DALENSINOBASICO.DB.Select().From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).IsEqualTo(oCurso.Codigo_Interno).And(Curso.Columns.CursoOficial).IsEqualTo(1).ExecuteAsCollection(Of CursoCollection)().FirstOrDefault
        If oCursoOficial Is Nothing Then
            Return selecoes
        End If

        Dim lstCursoAssociadosOficiais = New MatrizCurricularCollection().Where(MatrizCurricular.Columns.Fk_Curso, oCursoOficial.Pk_Curso).Load().GetList()
        Dim lstTipoDisciplinaOficiais = New CorrespondenciaTipoDisciplinasSecundarioCollection().Where(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, Comparison.In, (From x In lstCursoAssociadosOficiais Select x.Pk_MatrizCurricular).ToList()).Load().GetList()

        For Each oMatrizOficial In lstCursoAssociadosOficiais
            Dim OpcaoDisciplinar As String = ""

            ' Only option-group ids 25, 26 and 43 add a suffix. Any other id leaves Grupo empty.
            If oMatrizOficial.Fk_GrupoOpcaoDisciplinar = 25 Then
                OpcaoDisciplinar = " (LEI)"
            End If

            If oMatrizOficial.Fk_GrupoOpcaoDisciplinar = 26 Then
                OpcaoDisciplinar = " (LEII)"
            End If

            If oMatrizOficial.Fk_GrupoOpcaoDisciplinar = 43 Then
                OpcaoDisciplinar = " (LEIII)"
            End If
            Dim tipodis = lstTipoDisciplinaOficiais.FirstOrDefault(Function(x) x.Fk_MatrizCurricular = oMatrizOficial.Pk_MatrizCurricular)
            ' A row with no subject-type row reads as type 0 (component "CC", no group).
            Dim idTipo As Integer = If(tipodis Is Nothing, 0, tipodis.Fk_TipoDisciplina)

            Dim Componente = (New HabilitacoesService).DaComponenteDisciplina(idTipo)
            Dim Grupo = (New HabilitacoesService).DaGrupoDisciplina(idTipo)
            ' The leading space is added only when a group exists, so an empty group stays empty.
            If (Not String.IsNullOrEmpty(Grupo)) Then
                Grupo = " " & Grupo
            End If

            Dim oDisc = New GalmelioDal.DALENSINOBASICO.Disciplina(oMatrizOficial.Fk_Disciplina)

            ' Candidate local rows must match both the subject and the option group.
            lst = lstCursoAssociados.FindAll(Function(x) x.Fk_Disciplina = oMatrizOficial.Fk_Disciplina And x.Fk_GrupoOpcaoDisciplinar = oMatrizOficial.Fk_GrupoOpcaoDisciplinar)
            ' The local row's type must also equal the official row's type. An official row of
            ' type 3 pairs only with a matching local row whose type row is also 3. With no match,
            ' IdMatriz stays 0.
            Dim tipoMatriz = lstTipoDisciplina.FirstOrDefault(Function(x) x.Fk_TipoDisciplina = idTipo And lst.Select(Function(f) f.Pk_MatrizCurricular).Contains(x.Fk_MatrizCurricular))

            Dim idMatriz As Integer = 0

            If Not tipoMatriz Is Nothing Then
                idMatriz = tipoMatriz.Fk_MatrizCurricular
            End If


            Dim oDisciplina = New Disciplina With {
                 .IdMatrizOficial = oMatrizOficial.Pk_MatrizCurricular,
                 .IdMatriz = idMatriz,
                 .Componente = Componente,
                 .Disciplina = oDisc.NomeExtenso,
                 .GrupoComp = Grupo,
                 .Grupo = OpcaoDisciplinar,
                 .Ordem = oMatrizOficial.Ordem
             }



            selecoes.Add(oDisciplina)
        Next

        ' Covers local rows whose key was not used as any IdMatriz above. Only those without a
        ' subject-type row produce a record.
        For Each it In lstCursoAssociados.FindAll(Function(x) Not selecoes.Select(Function(f) f.IdMatriz).Contains(x.Pk_MatrizCurricular))
            Dim tipodis = lstTipoDisciplina.FirstOrDefault(Function(x) x.Fk_MatrizCurricular = it.Pk_MatrizCurricular)

            If Not tipodis Is Nothing Then

            Else
                ' These records have no official row, a fixed "CC" component and blank groups.
                Dim oDisciplina = New Disciplina With {
             .IdMatrizOficial = 0,
             .IdMatriz = it.Pk_MatrizCurricular,
             .Componente = "CC",
             .Disciplina = New GalmelioDal.DALENSINOBASICO.Disciplina(it.Fk_Disciplina).NomeExtenso,
             .Grupo = "",
             .GrupoComp = "",
             .Ordem = it.Ordem
            }
                selecoes.Add(oDisciplina)
            End If
        Next

        Return selecoes
    End Function

    ''' <summary>
    ''' Each referenced row is loaded and saved separately, so a paired record updates two rows with
    ''' the same Ordem. If a save fails midway, the rows saved before it keep their new order.
    ''' </summary>
    Public Shared Sub Save(ByVal lista As List(Of Disciplina))
        For Each disc In lista
            ' Appended local-only records carry 0 here and update just their own row.
            If disc.IdMatrizOficial > 0 Then
                Dim oMat = New GalmelioDal.DALENSINOBASICO.MatrizCurricular(disc.IdMatrizOficial)
                oMat.Ordem = disc.Ordem
                oMat.Save()
            End If

            If disc.IdMatriz > 0 Then
                Dim oMat = New GalmelioDal.DALENSINOBASICO.MatrizCurricular(disc.IdMatriz)
                oMat.Ordem = disc.Ordem
                oMat.Save()
            End If

        Next
    End Sub

End Class
