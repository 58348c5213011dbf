Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper

Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports TalroZo.DALDTOs

Namespace InovarProfij

    Partial Public Class ProfessorService

        ''' <summary>
        ''' Returns entries keyed "class#module#offerShift#1". Joint-group entries append "#n#1",
        ''' and the all-shifts entry uses offer-shift 0.
        ''' </summary>
        Public Function DaListaTurmasModulosProfessorAulasConjuntas(
            idProfessor As Integer, idEscola As Integer, anoLectivo As Integer, pkGestor As Integer) As Dictionary(Of String, DTOIdentificadoresUnidadeLectivaProfij)

            Dim res = New Dictionary(Of String, DTOIdentificadoresUnidadeLectivaProfij)
            Dim ts = New EnsinoBasico.TurmaServiceNovoLayout
            Dim tservice = New TurmasService
            Dim uteis = New EnsinoBasico.UtilService

            ' The school year's first-period start and third-period end bound the assignment
            ' dates. An assignment is kept if it overlaps that span. CONVERT style 105 reads the
            ' parameters as dd-mm-yyyy.
            Dim al = New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, anoLectivo)
            ' --Query para obter os módulos agrupados com turno e turma (professor tutor) [Disciplinas Modular]

            Dim sqlQuery = DB.Select(
                    OfertaModuloProfessor.Columns.Fk_OfertaTurnoModulo & " AS Fk_OfertaTurno",
                    GrupoAulasConjuntasModulo.Columns.Pk_GrupoAulasConjuntasModulos & " AS Pk_GrupoAulasConjuntas",
                    GrupoAulasConjuntasModulo.Columns.Grupo & " AS Grupo",
                    OfertaTurnoModulo.Columns.Numero & " AS Numero",
                    MatrizModular.Columns.Fk_Modulo & " AS Fk_Modulo",
                    OfertaModular.Columns.Fk_Turma & " AS Fk_Turma",
                    Turma.Columns.Designacao & " AS Designacao",
                    Turma.Columns.Fk_Ano & " AS Fk_Ano",
                    MatrizModular.Columns.Fk_GrupoOpcaoModular & " AS Fk_GrupoOpcaoDisciplinar") _
                .From(OfertaTurnoModulo.Schema) _
                .InnerJoin(OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn, OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn) _
                .InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn) _
                .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaModular.Fk_TurmaColumn) _
                .LeftOuterJoin(GrupoAulasConjuntasModulo.Fk_OfertaModuloProfessorColumn, OfertaModuloProfessor.Pk_OfertaModuloProfessorColumn) _
                .BuildSqlStatement() & " WHERE " &
                    OfertaModuloProfessor.Columns.Fk_Professor & " = @idProfessor " & " AND " &
                    Turma.Columns.Fk_Escola & " = @idEscola " & " AND " &
                    Turma.Columns.AnoLectivo & " = @anoLectivo " & " AND " &
                    OfertaModular.Columns.CargaHorariaSemanal & " <> 0" & " AND " &
                    OfertaModuloProfessor.Columns.Activo & " = 1 AND " &
                    OfertaModuloProfessor.Columns.Inicio & " <= CONVERT(DATETIME, @P3DataFim, 105) AND " &
                    OfertaModuloProfessor.Columns.Fim & " >= CONVERT(DATETIME, @P1DataInicio, 105)"

            ' The manager filter applies only for pkGestor > 0. The parameter is bound even when
            ' unused.
            If pkGestor > 0 Then
                sqlQuery &= " AND " & Turma.Columns.Fk_Gestor & " = @pkGestor"
            End If

            sqlQuery &= " ORDER BY " & Turma.Columns.Fk_Ano & ", " & Turma.Columns.Designacao


            Dim params = {
                    SQL.Parameter("idEscola", idEscola),
                    SQL.Parameter("anoLectivo", anoLectivo),
                    SQL.Parameter("P3DataFim", al.P3DataFim),
                    SQL.Parameter("P1DataInicio", al.P1DataInicio),
                    SQL.Parameter("pkGestor", pkGestor)
                }
            Dim dtQuery = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("idProfessor", idProfessor), params)

            Dim x = dtQuery.Distinct("Fk_Modulo").ToList()
            Dim ufcds = DALMISI.DB.Select().From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(x).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()
            Dim modulos = New Dictionary(Of Integer, DALMISI.Cursos_Ufcd)

            For Each item In ufcds
                modulos.Add(item.Pk_Curso_Ufcd, item)
            Next
            Dim dtQueryMaxTurnos = tservice.DaNumeroMaximoTurnosModulos(
                dtQuery.Distinct(Of Integer)("Fk_Modulo").ToList(), dtQuery.Distinct(Of Integer)("Fk_Turma").ToList())
            ' agrupar todos os turnos dos mesmos módulos
            Dim dic = New Dictionary(Of String, List(Of Integer))

            ' Shift numbers per "class#module", read with Try defaulting to 0. They are used below
            ' to decide whether the teacher covers every shift.
            For Each row As DataRow In dtQuery.Rows
                Dim key = CStr(row.Try("Fk_Turma", 0)) & "#" & CStr(row.Try("Fk_Modulo", 0))
                If dic.ContainsKey(key) Then
                    If Not dic(key).Contains(row.Try("Numero", 0)) Then dic(key).Add(row.Try("Numero", 0))
                Else
                    dic(key) = {row.Try("Numero", 0)}.ToList()
                End If
            Next

            Dim teemTurno = tservice.VerificaListaModulosTeemTurno(dtQuery.Distinct(Of Integer)("Fk_OfertaTurno").ToList())
            ' Counter for group-entry keys. It is never reset, so suffixes are unique within one
            ' call.
            Dim keyTodosTurnos = 0
            For Each row As DataRow In dtQuery.Rows
                With row
                    Dim idc As Integer = CInt(.Item("Fk_Modulo"))
                    Dim idt As Integer = CInt(.Item("Fk_Turma"))
                    Dim idTurnoAux As Integer = CInt(.Item("Fk_OfertaTurno"))
                    Dim anoAux As Integer = CInt(.Item("Fk_Ano"))
                    Dim designacaoAux As String = CStr(.Item("Designacao"))
                    Dim numTurno As Integer = CInt(.Item("Numero"))
                    ' key stays 0 for every entry built here.
                    Dim key As Integer = 0
                    ' Novo Modelo
                    ' pela implementação do Modelo em que é possível
                    ' associar cada turno da oferta a um Gestor (Professor)
                    ' temos para cada turno uma instância de OfertaTurnoModulo,
                    ' que contém o numero de turno, e uma instância de OfertaModuloProfessor
                    ' que liga o Professor ao turno da disciplina.
                    ' Logo, deve de cada Turma existir apenas um instância de OfertaModular
                    ' que representa todos os turnos de um determinado módulo,
                    ' mas devem existir N instâncias de OfertaTurnoModulo
                    ' Isto depende directamente de como está implementada a Matriz Modular.
                    '///////////////////////////////////////////////////////////////////////////////////////////////////

                    Dim codigoTurno = idt & "#" & idc & "#" & idTurnoAux & "#" & 1 '-> na query 

                    ' Only plain keys added at 161 stop a later row for the same offer-shift.
                    ' Group entries use the longer key and do not.
                    If res.ContainsKey(codigoTurno) Then
                        Continue For
                    End If
                    ' a disciplina associada ao turno da linha en cada iteração
                    Dim aulasConjuntas = Not row("Grupo") Is DBNull.Value
                    Dim designacaoAno = EnsinoBasico.UtilService.DaDesignacaoAno(anoAux)

                    ' variável de controle que indica se já foram processadas aulas conjuntas
                    ' se sim não deve processar o exist
                    Dim processadas = False
                    Dim grupoConjunto = 0
                    ' Modules with no Cursos_Ufcd row are dropped silently, since their
                    ' designation is needed.
                    If (Not modulos.ContainsKey(idc)) Then
                        Continue For
                    End If
                    Dim designacaoModulo = modulos(idc).Ufcd
                    ' The "(Tn)" suffix is added only for offer-shifts that
                    ' VerificaListaModulosTeemTurno reports as having shifts.
                    If teemTurno(idTurnoAux) Then designacaoModulo = designacaoModulo & " (T" & CStr(numTurno) & ")"
                    If aulasConjuntas Then
                        grupoConjunto = CInt(row("Grupo"))
                        designacaoModulo = designacaoModulo & " (G" & CStr(grupoConjunto) & ")"
                        ' Earlier entries of the same class, module and group absorb this row's
                        ' offer-shift and text. When any match, processadas skips the plain entry
                        ' below. A row that finds no match gets both the group entry and the plain
                        ' one.
                        For Each itm As KeyValuePair(Of String, DTOIdentificadoresUnidadeLectivaProfij) In res.Where(Function(x1) x1.Value.ID_Disciplina = idc _
                                AndAlso x1.Value.ID_Turma = idt _
                                AndAlso x1.Value.Grupo = grupoConjunto)
                            processadas = True
                            res(itm.Key).Aula_Conjunta = True
                            res(itm.Key).ConstroiTexto(designacaoAno, designacaoAux, designacaoModulo)
                            res(itm.Key).AddIDOfertaTurno(idTurnoAux)
                            res(itm.Key).AddPkTurma(idt)
                        Next

                        ' This entry passes False for the joint flag. It is set to True only when
                        ' a later row of the same group matches it.
                        Dim ident = New DTOIdentificadoresUnidadeLectivaProfij(idt, designacaoAux, idc, modulos(idc).Ufcd,
                                                          idTurnoAux, numTurno, anoAux, designacaoAno,
                                                          grupoConjunto, False, key, True)
                        ident.ConstroiTexto(designacaoAno, designacaoAux, designacaoModulo)
                        ident.AddIDOfertaTurno(idTurnoAux)
                        ident.AddPkTurma(idt)
                        ' Group entries get the extra "#n#1" suffix from keyTodosTurnos, which
                        ' increases across the whole call. This keeps them distinct from each
                        ' other and from plain keys.
                        res.Add(codigoTurno & "#" & CStr(keyTodosTurnos) & "#" & 1, ident)
                        keyTodosTurnos += 1
                    End If
                    If processadas Then Continue For

                    Dim identificador = New DTOIdentificadoresUnidadeLectivaProfij(idt, designacaoAux, idc, modulos(idc).Ufcd,
                                                          idTurnoAux, numTurno, anoAux, designacaoAno,
                                                          grupoConjunto, aulasConjuntas, key, True)
                    identificador.ConstroiTexto(designacaoAno, designacaoAux, designacaoModulo)
                    identificador.AddIDOfertaTurno(idTurnoAux)
                    identificador.AddPkTurma(idt)
                    res.Add(codigoTurno, identificador)

                    'inserir a opçao para todos os turnos da mesm cadeira
                    'verificar se têm mais do que 1 turno, porque caso contrário já está lá a cadeira repetida
                    Dim numeroTurnosCadeira = 0
                    ' Single-shift modules are filtered out by "Turnos > 1", so
                    ' numeroTurnosCadeira stays 0 for them. Since the count is never 0, they never
                    ' get an all-shifts entry.
                    Dim rows2 = dtQueryMaxTurnos.Select("Fk_Disciplina = " & idc & " AND Fk_Turma = " & idt & " AND Turnos > 1")
                    If rows2.Count() > 0 Then
                        numeroTurnosCadeira = CInt(rows2(0)("Turnos"))
                    End If

                    ' Dic holds one number per distinct shift. The all-shifts
                    ' entry is added only when that count equals the module's shift total, e.g.
                    ' shifts 1, 2 and 3 of a three-shift module give 3 = 3. It is stored with the
                    ' indexer under offer-shift 0, so each later row that qualifies overwrites it
                    ' with that row's shift number and group.
                    If dic(CStr(idt) & "#" & CStr(idc)).Count() = numeroTurnosCadeira Then
                        ' inserir a opção de Todos os Turnos
                        designacaoModulo = "<Todos os Turnos (" & modulos(idc).Ufcd & ")>"
                        codigoTurno = idt & "#" & idc & "#" & 0 & "#" & 1 '-> na query 
                        identificador = New DTOIdentificadoresUnidadeLectivaProfij(idt, designacaoAux, idc, modulos(idc).Ufcd,
                                                                           0, numTurno, anoAux, designacaoAno,
                                                                           grupoConjunto, False, key, True)
                        identificador.ConstroiTexto(designacaoAno, designacaoAux, designacaoModulo)
                        identificador.AddIDOfertaTurno(0)
                        identificador.AddPkTurma(idt)
                        res(codigoTurno) = identificador
                    End If
                End With
            Next

            Return res
        End Function

    End Class
End Namespace
