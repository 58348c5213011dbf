Imports BriteRix.DAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Enums.Base
Imports MilaLia.Core.[Shared]
Imports MilaLia.Enums
Imports TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupDistribuicaoRegular

Namespace GLOBAL_.MonitorizacaoSumarios
''' <summary>
''' Vocational lookup over ProfessorTurno. The query always selects 0 for Fk_TipoDisciplina, so
''' stored keys end in #0, and a caller passing a non-zero idTipoD never matches.
''' </summary>
Public Class LookupDistribuicaoProfissional
    ''' <summary>
    ''' Hash-table:
    ''' Key: string no formato IDPROF#IDTURMA#IDDISCIPLINA#IDGRUPO#IDTIPOD
    ''' Value: lista de valores, cada um com o número do turno e com a info da ofertaProfessor
    ''' </summary>
    ''' <remarks></remarks>
    Private _hash As Dictionary(Of String, List(Of DistribuicaoProfissionalInfo))

    ''' <summary>
    ''' Contém, por cada turma e disciplina, o número máximo de turnos
    ''' e a contagem de turnos de cada docente
    ''' </summary>
    ''' <remarks></remarks>
    Private _turmaDisciplinaTurnos As Dictionary(Of String, TurnosPorTurmaDisciplina)


    Private Class DistribuicaoProfissionalInfo

        Property Turno As Integer
        Property Info As OfertaProfessorInfo


        ''' <summary>
        ''' Por uma questão de reaproveitamento, criaremos uma OfertaProfessorInfo passível de ser usada
        ''' com a de registos planeados do Ensino regular, por forma a que possamos usar código que operou
        ''' inicialmente para o ensino regular
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property InfoLegado As OfertaProfessorInfo

        ''' <summary>
        ''' info must not be Nothing. InfoLegado is built from info.Inicio and info.Fim only, with
        ''' the other arguments Nothing or 0, so it holds no substitution data.
        ''' </summary>
        Public Sub New(turno As Integer, info As OfertaProfessorInfo)
            Me.Turno = turno
            Me.Info = info

            'Criar uma info legada
            Me.InfoLegado = New OfertaProfessorInfo(info.Inicio, info.Fim, Nothing, 0, 0, Nothing, Nothing, 0)

        End Sub
    End Class

    ''' <summary>
    ''' Contém, para cada emparelhamento turma/disciplina de um dado ano-letivo, 
    ''' o nº máximo de turnos previstos na OfertaTurno e, por cada professor,
    ''' um contador do numero de turnos que lhe estão distribuídos.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class TurnosPorTurmaDisciplina
        Property MaxTurno As Integer
        Property ContagemPorProfessor As Dictionary(Of Integer, Integer)
        Sub New()
            ContagemPorProfessor = New Dictionary(Of Integer, Integer)
        End Sub
    End Class


    ''' <summary>
    ''' Lookup por id de oferta-professor. Contém todos aqueles que estão em OfertaProfessor, já que são todos
    ''' significativos, quer para o planeado, quer para os reais. Notar que este não é o caso do ensino regular
    ''' </summary>
    ''' <remarks></remarks>
    Private _porId As Dictionary(Of Integer, OfertaProfessorInfo)

    ''' <summary>
    ''' Para evitar contagens duplicadas, mantemos um hashset com a chave de identificacao 
    ''' extendida com o dia inicial e final da OP e o numero de turno
    ''' </summary>
    ''' <remarks></remarks>
    Private _linhasContadas As HashSet(Of String)

    ''' <summary>
    ''' Constroi o lookup para um determinado ano-letivo. Admite opcionalmente um professor. Caso este
    ''' seja passado, então são apenas carregadas as suas distribuições
    ''' </summary>
    ''' <param name="anoLetivo"></param>
    ''' <param name="idProfessorOpcional"></param>
    ''' <remarks></remarks>
    Sub New(anoLetivo As Integer, Optional idProfessorOpcional As Integer = 0)
        _hash = New Dictionary(Of String, List(Of DistribuicaoProfissionalInfo))
        _turmaDisciplinaTurnos = New Dictionary(Of String, TurnosPorTurmaDisciplina)
        _porId = New Dictionary(Of Integer, OfertaProfessorInfo)

        _linhasContadas = New HashSet(Of String)

        ' A null Fk_GrupoOpcaoDisciplinar is read as 0, so callers must pass idGrupo 0 for
        ' disciplines without an option group.
        Dim query = DB.Select(
        "DISTINCT " & ProfessorTurno.Columns.Fk_Professor,
        Turma.Columns.Pk_Turma,
        MatrizCurricular.Columns.Fk_Disciplina,
        "ISNULL(" & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) AS Fk_GrupoOpcaoDisciplinar",
        "0 AS Fk_TipoDisciplina",
        ProfessorTurno.Columns.Inicio,
        ProfessorTurno.Columns.Fim,
         ProfessorTurno.Columns.Pk_ProfessorTurno,
         ProfessorTurno.Columns.Fk_MotivoSubstituicao,
         ProfessorTurno.Columns.Fk_OfertaProfessorSubstituido,
         ProfessorTurno.Columns.DataAtribuicao,
         ProfessorTurno.Fk_OfertaTurnoColumn.QualifiedName & " AS " & ProfessorTurno.Columns.Fk_OfertaTurno,
          OfertaTurno.Columns.Numero
     ).From(DistribuicaoCurricular.Schema).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(OfertaCurricular.Fk_DistribuicaoCurricularColumn, DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(ProfessorTurno.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
        ' With a professor filter, MaxTurno and the counts come only from that professor's rows.
        ' The turno-0 test then compares against that professor's own highest turno.
        If idProfessorOpcional > 0 Then
            query.And(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(idProfessorOpcional)
        End If
        Dim dt = query.ExecuteDataSet.Tables(0)
        For Each r As DataRow In dt.Rows
            Dim idProfessor = r.Try("Fk_Professor", 0)
            Dim idTurma = r.Try("Pk_Turma", 0)
            Dim idDisciplina = r.Try("Fk_Disciplina", 0)
            ' A missing Numero is stored as turno 0.
            Dim numero = r.Try("Numero", 0) 'turno
            Dim idGrupo = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Dim idTipoD = r.Try("Fk_TipoDisciplina", 0)

            Dim info = OfertaProfessorInfo.FromRow(r, ProfessorTurno.Columns.Pk_ProfessorTurno, ProfessorTurno.Columns.Fk_OfertaTurno)
            Dim key = GetKey(idProfessor, idTurma, idDisciplina, idGrupo, idTipoD)
            If Not _hash.ContainsKey(key) Then
                _hash(key) = New List(Of DistribuicaoProfissionalInfo)
            End If
            _hash(key).Add(New DistribuicaoProfissionalInfo(numero, info))
            ' Rows without a positive id are not indexed by id. A repeated id keeps the last row
            ' read.
            If info.IdOfertaProfessor > 0 Then
                _porId(info.IdOfertaProfessor) = info
            End If

            'lookup por turma e disciplina, com o número máximo de turnos e a contagem de turnos por professor
            Dim k = idTurma.ToString() & "#" & idDisciplina.ToString()
            If Not _turmaDisciplinaTurnos.ContainsKey(k) Then
                _turmaDisciplinaTurnos(k) = New TurnosPorTurmaDisciplina()
            End If
            Dim tt = _turmaDisciplinaTurnos.Item(k)

            If numero > tt.MaxTurno Then
                tt.MaxTurno = numero
            End If

            'Só contamos uma contribuição por linha, identificada pela chave, inicio, fim e turno
            Dim codigoUnicoDasLinhaNaSucessao = String.Join("#", {key, info.Inicio.ToString("yyyyMMdd"), info.Fim.ToString("yyyyMMdd"), numero}) 'numero é o turno...
            If _linhasContadas.Add(codigoUnicoDasLinhaNaSucessao) Then
                tt.ContagemPorProfessor.Item(idProfessor) = tt.ContagemPorProfessor.Try(idProfessor, 0) + 1
            End If
        Next


    End Sub

    Public Function GetOfertaProfessorPorId(idProfessorTurno As Integer) As OfertaProfessorInfo
        Return _porId.Try(idProfessorTurno, Nothing)
    End Function

    Private Function GetKey(idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer) As String
        Return String.Join("#", {CStr(idProfessor), CStr(idTurma), CStr(idDisciplina), CStr(idGrupo), CStr(idTipoD)})
    End Function

    Public Function GetOfertaProfessorInfo(idProfessor As Integer, dia As Date, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As Integer) As OfertaProfessorInfo
        Dim distribuicao = Procurar(idProfessor, dia, idTurma, idDisciplina, idGrupo, idTipoD, turno)
        Return If(distribuicao Is Nothing, Nothing, distribuicao.InfoLegado)
    End Function

    Public Function GetOfertaProfessorInfoCompleta(idProfessor As Integer, dia As Date, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As Integer) As OfertaProfessorInfo
        Return Procurar(idProfessor, dia, idTurma, idDisciplina, idGrupo, idTipoD, turno)?.Info
    End Function

    Private Function Procurar(idProfessor As Integer, dia As Date, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As Integer) As DistribuicaoProfissionalInfo
        Dim key = GetKey(idProfessor, idTurma, idDisciplina, idGrupo, idTipoD)
        ' An unknown professor/turma/disciplina/grupo/tipo combination returns Nothing, whatever
        ' the turno.
        If Not _hash.ContainsKey(key) Then
            Return Nothing
        End If
        Dim possiveisDesempates = _hash(key)

        ' Em turno NULO, usado pelo Ensino Profissional em sumários que não são por turno
        If turno = 0 Then

            ' Em turno 0, só se devolve a distribuição se o professor tiver contados
            ' todos os turnos previstos para a turma/disciplina
            Dim soTemUmturno As Boolean

            Dim k = idTurma.ToString() & "#" & idDisciplina.ToString()
            Dim tt = _turmaDisciplinaTurnos.Try(k, Nothing)

            ' Example: with MaxTurno 2 and the professor counted 2, a match is returned. With
            ' MaxTurno 1, turno 0 never matches.
            soTemUmturno = tt IsNot Nothing AndAlso tt.MaxTurno > 1 AndAlso tt.MaxTurno = tt.ContagemPorProfessor.Try(idProfessor, 0)
            If Not soTemUmturno Then
                Return Nothing
            Else
                ' Returns the first row in load order whose period contains dia. The turno number
                ' is ignored here.
                Return possiveisDesempates.FirstOrDefault(Function(x) dia.IsBetween(x.Info.Inicio, x.Info.Fim))

            End If

            'Para sumarios manuais OU automatico onde já se injetou a ofertaturno:
        Else


            ' Only rows of the requested turno are considered, then the first whose period
            ' contains dia.
            Return possiveisDesempates.Where(Function(x) x.Turno = turno).FirstOrDefault(Function(x) dia.IsBetween(x.Info.Inicio, x.Info.Fim))

        End If
    End Function
End Class
End Namespace
