' TurmasService builds the joint-lesson entries for one teacher.
' DaListaDisciplinasAulasConjuntasProfessorModulos queries module offerings and returns a header
' entry followed by one entry per class. DaListaDisciplinasAulasConjuntasProfessorProfij converts
' discipline entries from DaListaDisciplinasAulasConjuntasProfessor, then these module entries,
' into DTODisciplinasConjuntasProfij objects. UtilsService keeps per-instance, overridable level
' ids, year lists and year counts with built-in defaults. Its other methods combine or format
' those values, filter teaching levels by type code and by use in non-official courses, and read a
' stored version value. CertificadoHabilitacoesPrinterPositionHelper declares no members.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Linq
Imports System.Web
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.InovarProfij
Imports TalroZo.DALDTOs
Imports TalroZo.Outras


Namespace InovarProfij


    Partial Public Class TurmasService


        'ModulosUFCDService


        Public Function DaListaDisciplinasAulasConjuntasProfessorModulos(pkProfessor As Int32, lPKOfertaTurno As List(Of Integer), grupo As Integer) As List(Of DTODisciplinasConjuntas)
            ' Stays empty and is returned as-is when the query yields no rows.
            Dim lResultModulos As New List(Of DTODisciplinasConjuntas)()

            ' Used here only to turn module keys into module names through GetDicModulos.
            Dim s As New ModulosUFCDService()
            ' The aliases (Numero, Grupo, Pk_OfertaTurno, Pk_Turma, PK_Modulo, Designacao,
            ' PK_MatrizModular) are the column names read from the rows below, so renaming one
            ' here breaks those reads. Rows are limited to the given turn offerings and this
            ' teacher, and offerings with zero weekly load are excluded.
            Dim q = DB.Select($"DISTINCT {OfertaTurnoModulo.Columns.Numero} Numero", GrupoAulasConjunta.Columns.Grupo + " Grupo", OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo + " Pk_OfertaTurno", Turma.Columns.Pk_Turma + " Pk_Turma", MatrizModular.Columns.Fk_Modulo + " PK_Modulo", Turma.Columns.Designacao + " Designacao", MatrizModular.Columns.Fk_GrupoOpcaoModular, MatrizModular.Columns.Pk_MatrizModular + " PK_MatrizModular", MatrizModular.Columns.Ordem) _
                    .From(GrupoAulasConjuntasModulo.Schema) _
                    .InnerJoin(OfertaModuloProfessor.Pk_OfertaModuloProfessorColumn, GrupoAulasConjuntasModulo.Fk_OfertaModuloProfessorColumn) _
                    .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn) _
                    .InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn) _
                    .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaModular.Fk_TurmaColumn) _
                    .Where(OfertaModuloProfessor.Columns.Fk_OfertaTurnoModulo).In(lPKOfertaTurno) _
                    .And(OfertaModuloProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                    .And(OfertaModular.Columns.CargaHorariaSemanal).IsNotEqualTo(0)

            ' A grupo of zero or less adds no group filter, so rows from every group come back.
            If (grupo > 0)
                q.And(GrupoAulasConjuntasModulo.Columns.Grupo).IsEqualTo(grupo)
            End If

            ' Sorting by matrix order first makes row 0 the first module in matrix order, and the
            ' header entry below is built from that row alone.
            q.OrderAsc(MatrizModular.Columns.Ordem).OrderAsc(Turma.Columns.Designacao)
            Dim dt = q.ExecuteDataSet().Tables(0)

            If (dt.Rows.Count = 0) Then Return lResultModulos

            ' Maps each distinct module key in the result to its name, and is used for both the
            ' header and the per-class lookups.
            Dim dictModulos = s.GetDicModulos(dt.Distinct("PK_Modulo").ToList())
            Dim row As System.Data.DataRow = dt.Rows(0)

            Dim PkModulo = CInt(row("PK_Modulo"))
            Dim nomeModulo = dictModulos(PkModulo)

            Dim nModulo = CInt(row("Numero"))


            ' Worked example: a module named "X" with Numero 2 and grupo 3 gives "X (T2) (G3)".
            ' With Numero 1 it gives "X (G3)", and with grupo 0 the suffix is " (G0)".
            Dim strModulo = nomeModulo & If(nModulo > 1, " (T" & nModulo & ")", "") & $" (G{grupo})"
            Dim pkMatrizMOdular = CInt(row("PK_MatrizModular"))

            ' Header entry: class id 0, empty designation, joint flag True. A null option-group
            ' column becomes 0.
            Dim modulo = New DTODisciplinasConjuntas(PkModulo, nomeModulo, grupo, nModulo, 0, "", True, CInt(If(row(MatrizModular.Columns.Fk_GrupoOpcaoModular) Is DBNull.Value, 0, row(MatrizModular.Columns.Fk_GrupoOpcaoModular))), pkMatrizMOdular, "")
            modulo.AtribuiTexto(strModulo)
            ' The header collects the (class, turn offering) pair of every row, including rows
            ' that belong to modules other than the one in row 0.
            For Each ro As DataRow In dt.Rows
                modulo.Add(ro.[Try]("Pk_Turma", 0), ro.[Try]("Pk_OfertaTurno", 0))
            Next
            lResultModulos.Add(modulo)

            ' Tracks classes already emitted, so each class gets exactly one entry, taken from its
            ' first row in sort order. Later rows for the same class appear only in the header's
            ' pairs.
            Dim lTurmas As New List(Of Integer)
            For Each ro As DataRow In dt.Rows
                Dim pkturma = CInt(ro("Pk_Turma"))
                If (lTurmas.Contains(pkturma)) Then
                    Continue For
                End If
                lTurmas.Add(pkturma)
                Dim dis = New DTODisciplinasConjuntas(CInt(ro("PK_Modulo")),
                                                      dictModulos(ro.[Try]("PK_Modulo", 0)),
                                                      CInt(ro("Grupo")),
                                                      CInt(ro("Numero")),
                                                      pkturma, CStr(ro("Designacao")),
                                                      False, CInt(If(ro(MatrizModular.Columns.Fk_GrupoOpcaoModular) Is DBNull.Value, 0, ro(MatrizModular.Columns.Fk_GrupoOpcaoModular))), CInt(ro("PK_MatrizModular")), "")
                ' The display text is "Turma - " followed by the class designation, for example
                ' "Turma - 10A".
                dis.AtribuiTexto("Turma - " & ro.[Try]("Designacao"))
                dis.Add(ro.[Try]("Pk_Turma", 0), ro.[Try]("Pk_OfertaTurno", 0))
                lResultModulos.Add(dis)
            Next
            Return lResultModulos
        End Function

        ''' <summary>
        ''' Discipline entries come first in the result, then module entries. Both keep their id
        ''' pairs and display text.
        ''' </summary>
        Public Function DaListaDisciplinasAulasConjuntasProfessorProfij(pkProfessor As Int32, lPKOfertaTurno As List(Of Integer), grupo As Integer) As List(Of DTODisciplinasConjuntasProfij)
            Dim lResultDisciplinas As New List(Of DTODisciplinasConjuntasProfij)()
            For Each dis As DTODisciplinasConjuntas In DaListaDisciplinasAulasConjuntasProfessor(pkProfessor, lPKOfertaTurno, grupo)
                ' For discipline entries the curricular-matrix key goes in the ninth constructor
                ' slot with 0 in the tenth, and the last flag is False.
                Dim disProfij As New DTODisciplinasConjuntasProfij(dis.PK_Disciplina, dis.Disciplina, dis.Grupo, dis.Turno, dis.ID_Turma, dis.Turma, dis.AulaConjunta, dis.FK_GrupoOpcaoDisciplinar, dis.Fk_MatrizCurricular, 0, False)
                disProfij.Add(dis.IDsTurmasEIDsOfertaTurno)
                disProfij.AtribuiTexto(dis.DaTexto)

                lResultDisciplinas.Add(disProfij)
            Next
            For Each dis In DaListaDisciplinasAulasConjuntasProfessorModulos(pkProfessor, lPKOfertaTurno, grupo)

                ' For module entries the slots are swapped: 0 goes ninth, the matrix key
                ' (PK_MatrizModular, stored in Fk_MatrizCurricular) goes tenth, and the flag is
                ' True. This lets the two sources be told apart downstream.
                Dim disProfij As New DTODisciplinasConjuntasProfij(dis.PK_Disciplina, dis.Disciplina, dis.Grupo, dis.Turno, dis.ID_Turma, dis.Turma, dis.AulaConjunta, dis.FK_GrupoOpcaoDisciplinar, 0, dis.Fk_MatrizCurricular, True)
                disProfij.Add(dis.IDsTurmasEIDsOfertaTurno)
                disProfij.AtribuiTexto(dis.DaTexto)
                lResultDisciplinas.Add(disProfij)
            Next
            Return lResultDisciplinas
        End Function



    End Class

    ''' <summary>
    ''' Every value below is an instance field with a default, so a setter changes only that one
    ''' instance. A new UtilsService always starts from the defaults.
    ''' </summary>
    Public Class UtilsService

        Private _idNivelPRofijNivel1 As Integer = 18
        Private _idNivelPRofijNivel2Tipo1 As Integer = 19
        Private _idNivelPRofijNivel2Tipo2 As Integer = 20
        Private _idNivelPRofijNivel3 As Integer = 21

        ''' <summary>
        ''' The list properties return these same list objects, not copies, so a caller that adds to
        ''' a returned list changes what GetListOfAnosProfij and ConvertListAnosProfijToIN produce
        ''' later.
        ''' </summary>
        Private _listaDeAnosPRofijNivel1 As List(Of Integer) = {32}.ToList()
        Private _listaDeAnosPRofijNivel2Tipo1 As List(Of Integer) = {33, 34}.ToList()
        Private _listaDeAnosPRofijNivel2Tipo2 As List(Of Integer) = {35}.ToList()
        Private _listaDeAnosPRofijNivel3 As List(Of Integer) = {36, 37, 38}.ToList()

        Private _numeroAnoNivelPRofijNivel1 As Integer = 1
        Private _numeroAnoNivelPRofijNivel2Tipo1 As Integer = 2
        Private _numeroAnoNivelPRofijNivel2Tipo2 As Integer = 1
        Private _numeroAnoNivelPRofijNivel3 As Integer = 3


        ''' <summary>
        ''' Concatenates the four year lists in level order. With the defaults the result is 32, 33,
        ''' 34, 35, 36, 37, 38. A new list is built on each call, so changing the result leaves the
        ''' fields untouched.
        ''' </summary>
        Public Function GetListYearProfij() As List(Of Integer)
            Dim lsCiclos As New List(Of Integer)
            lsCiclos.AddRange(_listaDeAnosPRofijNivel1)
            lsCiclos.AddRange(_listaDeAnosPRofijNivel2Tipo1)
            lsCiclos.AddRange(_listaDeAnosPRofijNivel2Tipo2)
            lsCiclos.AddRange(_listaDeAnosPRofijNivel3)
            Return lsCiclos
        End Function

        Public Property IdNivelPRofijNivel1() As Integer
            Get
                Return _idNivelPRofijNivel1
            End Get
            Set(ByVal value As Integer)
                _idNivelPRofijNivel1 = value
            End Set
        End Property

        Public Property IdNivelPRofijNivel2Tipo1() As Integer
            Get
                Return _idNivelPRofijNivel2Tipo1
            End Get
            Set(ByVal value As Integer)
                _idNivelPRofijNivel2Tipo1 = value
            End Set
        End Property

        Public Property IdNivelPRofijNivel2Tipo2() As Integer
            Get
                Return _idNivelPRofijNivel2Tipo2
            End Get
            Set(ByVal value As Integer)
                _idNivelPRofijNivel2Tipo2 = value
            End Set
        End Property

        Public Property IdNivelPRofijNivel3() As Integer
            Get
                Return _idNivelPRofijNivel3
            End Get
            Set(ByVal value As Integer)
                _idNivelPRofijNivel3 = value
            End Set
        End Property

        Public Property ListOfAnosPRofijNivel1() As List(Of Integer)
            Get
                Return _listaDeAnosPRofijNivel1
            End Get
            Set(ByVal value As List(Of Integer))
                _listaDeAnosPRofijNivel1 = value
            End Set
        End Property

        Public Property ListaDeAnosPRofijNivel2Tipo1() As List(Of Integer)
            Get
                Return _listaDeAnosPRofijNivel2Tipo1
            End Get
            Set(ByVal value As List(Of Integer))
                _listaDeAnosPRofijNivel2Tipo1 = value
            End Set
        End Property

        Public Property ListOfAnosPRofijNivel2Tipo2() As List(Of Integer)
            Get
                Return _listaDeAnosPRofijNivel2Tipo2
            End Get
            Set(ByVal value As List(Of Integer))
                _listaDeAnosPRofijNivel2Tipo2 = value
            End Set
        End Property

        Public Property ListOfAnosPRofijNivel3() As List(Of Integer)
            Get
                Return _listaDeAnosPRofijNivel3
            End Get
            Set(ByVal value As List(Of Integer))
                _listaDeAnosPRofijNivel3 = value
            End Set
        End Property

        Public Property NumberOfAnoNivelPRofijNivel1() As Integer
            Get
                Return _numeroAnoNivelPRofijNivel1
            End Get
            Set(ByVal value As Integer)
                _numeroAnoNivelPRofijNivel1 = value
            End Set
        End Property

        Public Property NumberOfAnoNivelPRofijNivel2Tipo1() As Integer
            Get
                Return _numeroAnoNivelPRofijNivel2Tipo1
            End Get
            Set(ByVal value As Integer)
                _numeroAnoNivelPRofijNivel2Tipo1 = value
            End Set
        End Property

        Public Property NumberOfAnoNivelPRofijNivel2Tipo2() As Integer
            Get
                Return _numeroAnoNivelPRofijNivel2Tipo2
            End Get
            Set(ByVal value As Integer)
                _numeroAnoNivelPRofijNivel2Tipo2 = value
            End Set
        End Property

        Public Property NumberOfAnoNivelPRofijNivel3() As Integer
            Get
                Return _numeroAnoNivelPRofijNivel3
            End Get
            Set(ByVal value As Integer)
                _numeroAnoNivelPRofijNivel3 = value
            End Set
        End Property


        ''' <summary>
        ''' The four level ids in fixed order, which with the defaults gives 18, 19, 20, 21.
        ''' </summary>
        Public Function GetListOfNilvelEnsinoProfij() As List(Of Integer)
            Return {_idNivelPRofijNivel1, _idNivelPRofijNivel2Tipo1, _idNivelPRofijNivel2Tipo2, _idNivelPRofijNivel3}.ToList()
        End Function

        ''' <summary>
        ''' Builds the same concatenation as GetListYearProfij, in the same order.
        ''' </summary>
        Public Function GetListOfAnosProfij() As List(Of Integer)
            Dim lsCiclos As New List(Of Integer)
            lsCiclos.AddRange(_listaDeAnosPRofijNivel1)
            lsCiclos.AddRange(_listaDeAnosPRofijNivel2Tipo1)
            lsCiclos.AddRange(_listaDeAnosPRofijNivel2Tipo2)
            lsCiclos.AddRange(_listaDeAnosPRofijNivel3)
            Return lsCiclos
        End Function


        ''' <summary>
        ''' Queries the GalmelioDal DALMISI database rather than the DB used elsewhere in this file.
        ''' It returns teaching levels whose Tipo is one of the four string codes, ordered by level
        ''' key.
        ''' </summary>
        Public Function DaListaNiveisEnsinoProfij(escolaAcores As Boolean) As List(Of DTONiveisEnsino)

            Dim ltEnsino As List(Of String) = New String() {"170", "180", "190", "200"}.ToList()

            Return GalmelioDal.DALMISI.DB.Select().From(GalmelioDal.DALMISI.NivelEnsino.Schema).And(GalmelioDal.DALMISI.NivelEnsino.Columns.Tipo).In(ltEnsino) _
                .OrderAsc(GalmelioDal.DALMISI.NivelEnsino.Columns.Pk_NivelEnsino) _
                .ExecuteTypedList(Of DTONiveisEnsino)()

        End Function

        ''' <summary>
        ''' Runs the same level query, then keeps only levels referenced by at least one
        ''' non-official course. The original key order is preserved.
        ''' </summary>
        Public Function DaListaNiveisEnsinoProfijComCursoNaoOficiais(escolaAcores As Boolean) As List(Of DTONiveisEnsino)
            Dim ltEnsino As List(Of String) = New String() {"170", "180", "190", "200"}.ToList()
            Dim niveisEnsino As List(Of DTONiveisEnsino)
            niveisEnsino = GalmelioDal.DALMISI.DB.Select().From(GalmelioDal.DALMISI.NivelEnsino.Schema).And(GalmelioDal.DALMISI.NivelEnsino.Columns.Tipo).In(ltEnsino) _
                        .OrderAsc(GalmelioDal.DALMISI.NivelEnsino.Columns.Pk_NivelEnsino) _
                        .ExecuteTypedList(Of DTONiveisEnsino)()
            ' Distinct keys keep the IN list short when the level query repeats a key.
            Dim lSIdNivel As List(Of Integer) = niveisEnsino.Select(Function(x) x.PK_NivelEnsino).Distinct().ToList()
            Dim listNivelesCursos As List(Of Integer) = GetNiveisUsadosEmCursoNaoOficiais(lSIdNivel)
            Return niveisEnsino.Where(Function(x) listNivelesCursos.Contains(x.PK_NivelEnsino)).ToList()
        End Function

        ''' <summary>
        ''' Returns the distinct course level keys for courses with CursoOficial equal to 0, limited
        ''' to the keys passed in.
        ''' </summary>
        Private Function GetNiveisUsadosEmCursoNaoOficiais(l As List(Of Integer)) As List(Of Integer)
            Dim dt As DataTable = DB.Select("Distinct " & Curso.Columns.Fk_NivelEnsino) _
                                        .From(Curso.Schema) _
                                        .Where(Curso.Columns.CursoOficial).IsEqualTo(0) _
                                        .And(Curso.Columns.Fk_NivelEnsino).In(l) _
                                        .ExecuteDataSet().Tables(0)
            Dim listAnoss As List(Of Integer) = dt.Distinct(Curso.Columns.Fk_NivelEnsino)
            Return listAnoss.ToList()
        End Function


        ''' <summary>
        ''' Joins the year ids with commas after a single leading space. With the defaults the
        ''' result is " 32,33,34,35,36,37,38", and an empty year list yields just " ".
        ''' </summary>
        Public Function ConvertListAnosProfijToIN() As String
            Dim list = GetListOfAnosProfij()
            Dim inString As String = " "
            Dim first As Boolean = True

            For Each idAno In list
                If first Then
                    inString = inString & idAno
                    first = False
                Else
                    inString = inString & "," & idAno
                End If
            Next
            Return inString
        End Function

        ''' <summary>
        ''' Keeps overwriting the result, so it ends with the Versao of the last row in collection
        ''' order. The query sets no ordering, and an empty table yields "".
        ''' </summary>
        Public Function GetDataBaseVersion() As String
            Dim vColl As VersaoProfijCollection = DB.Select.From(VersaoProfij.Schema).ExecuteAsCollection(Of VersaoProfijCollection)
            Dim result As String = ""
            For Each vP As VersaoProfij In vColl
                result = vP.Versao
            Next
            Return result
        End Function
    End Class

End Namespace

Public Class CertificadoHabilitacoesPrinterPositionHelper

End Class
