' Seeds and patches reference data in the database reached through the provider named by each
' caller. Every routine first runs a lookup and writes only when that lookup allows. The largest
' routine builds one course: a list of '#'-separated entries and a dictionary that maps each
' entry's leading number to a list of module ids, creating some modules along the way. It passes
' both to Actualizacoes_Funcoes.CriaNovoCurso, then completes the new record through DAL.Curso.
' The other routines add a D_SituacaoMatricula row with an explicit key, clear the SMTP columns of
' D_Configuracao, fill D_AnoLectivoTempoLectivo, and add rows to T_CODIGOS_POSTAIS and
' D_TipoFalta, with reads going through Actualizacoes_Funcoes.GetDataSet and writes through
' ExecuteSQL.
Partial Public Class Actualizacoes_Funcoes3

    ''' <summary>
    ''' Creates the course only if no C_Curso row matches all five identifying values, so a repeat
    ''' call finds the course and writes nothing. Otherwise it fills ListaCursos with 19 entries in
    ''' order and fills ListaModulosPorModuloGrupoOpcao with one module-id list per entry, and hands
    ''' both to CriaNovoCurso.
    ''' </summary>
    Public Shared Sub CriaNovoCursoInterpreteDancaContemporanea_TomasPrirerel(ByVal NomeProvider As String)
        Dim ListaCursos As List(Of String) = New List(Of String)

        Dim GrupoOpcao As New List(Of Integer)

        ' Keyed by the first '#'-separated field of each ListaCursos entry. Dictionary.Add throws
        ' ArgumentException on a repeated key, so every entry must start with a distinct number.
        Dim ListaModulosPorModuloGrupoOpcao As Dictionary(Of Integer, List(Of Integer)) = New Dictionary(Of Integer, List(Of Integer))

        Dim ContadorGrupos As Integer = 0

        ' The full course name is both the lookup key below and the name handed to CriaNovoCurso.
        ' Editing it makes the existence check miss a course created under the old name, and
        ' another course gets built.
        Dim CodigoCurso As String = "Interprete de Dança Contemporânea - ES Tomás Prirerel (A Partir De 2011/2012)"
        ' These four values appear both in the WHERE clause and in the CriaNovoCurso call, so they
        ' must change together. Otherwise the check and the created row stop matching.
        Dim AnoInicial As Integer = 10
        Dim Duracao As Integer = 3
        Dim FK_SistemaEnsino As Integer = 2
        Dim FK_NivelEnsino As Integer = 5

        Dim strSQL As String = ""
        strSQL = "SELECT PK_Curso "
        strSQL += "FROM C_Curso "
        ' All five conditions must hold for a match. The name goes into the quoted literal as
        ' written, while the numbers are concatenated unquoted.
        strSQL += "WHERE (Nome = '" & CodigoCurso & "') AND (AnoInicial = " & AnoInicial & ") AND (Duracao = " & Duracao & ") AND (FK_SistemaEnsino = " & FK_SistemaEnsino & ") AND (FK_NivelEnsino = " & FK_NivelEnsino & ") "
        ' GROUP BY PK_Curso collapses repeated keys, so the row count below is zero or the number
        ' of distinct matching courses.
        strSQL += "GROUP BY PK_Curso"

        Dim ds As DataSet
        ' The check reads only the first table of the returned DataSet.
        ds = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        ' Zero rows is the only case that builds anything. One or more matching courses leave the
        ' routine with no writes at all.
        If ds.Tables(0).Rows.Count = 0 Then

            ' Each entry holds five '#'-separated fields. The first field repeats the dictionary
            ' key used a few lines later (578 here), and the second numbers the entries 1 to 19 in
            ' the order they are added. The fourth field is empty in some entries and 21 in
            ' others.
            ListaCursos.Add("578#1#320##13")
            With GrupoOpcao
                ' The first groups list module ids as literal numbers, here 1 to 12, stored in the
                ' order added.
                .Add(1)
                .Add(2)
                .Add(3)
                .Add(4)
                .Add(5)
                .Add(6)
                .Add(7)
                .Add(8)
                .Add(9)
                .Add(10)
                .Add(11)
                .Add(12)
            End With
            ' The dictionary keeps a reference to this list object, not a copy taken at this
            ' moment.
            ListaModulosPorModuloGrupoOpcao.Add(578, GrupoOpcao)

            ListaCursos.Add("399#2#220#21#13")
            ' A fresh list is needed for every group. Reusing the previous object would add these
            ' ids to the list already stored under 578, and both keys would then share one merged
            ' list.
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(89)
                .Add(90)
                .Add(91)
                .Add(92)
                .Add(93)
                .Add(94)
                .Add(95)
                .Add(96)
                .Add(97)
            End With
            ListaModulosPorModuloGrupoOpcao.Add(399, GrupoOpcao)

            ListaCursos.Add("331#3#220#21#13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(98)
                .Add(99)
                .Add(100)
                .Add(101)
                .Add(102)
                .Add(103)
                .Add(104)
                .Add(105)
                .Add(106)
            End With
            ListaModulosPorModuloGrupoOpcao.Add(331, GrupoOpcao)

            ListaCursos.Add("274#4#220#21#13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                ' From this group on, most ids are resolved from internal module codes through
                ' DaIDModuloPeloCodigoInterno instead of being written as literals. Each call runs
                ' while the lists are being built, before CriaNovoCurso.
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(274, GrupoOpcao)

            ListaCursos.Add("17#5#220#21#13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(17, GrupoOpcao)

            ListaCursos.Add("401#6#220#21#13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(401, GrupoOpcao)

            ListaCursos.Add("333#7#220#21#13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(333, GrupoOpcao)

            ListaCursos.Add("275#8#220#21#13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(275, GrupoOpcao)

            ListaCursos.Add("20#9#220#21#13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(20, GrupoOpcao)

            ' This entry and the next go back to literal ids, and their fourth field is empty
            ' again.
            ListaCursos.Add("63#10#220##13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(107)
                .Add(108)
                .Add(109)
                .Add(110)
                .Add(111)
                .Add(112)
            End With
            ListaModulosPorModuloGrupoOpcao.Add(63, GrupoOpcao)

            ListaCursos.Add("241#11#140##13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(113)
                .Add(114)
                .Add(115)
                .Add(116)
                .Add(117)
                .Add(118)
                .Add(119)
                .Add(120)
                .Add(121)
                .Add(122)
                .Add(123)
                .Add(124)
                ' The list is stored as written, so 126 to 128 come before 125 in the group for
                ' key 241.
                .Add(126)
                .Add(127)
                .Add(128)
                .Add(125)
            End With
            ListaModulosPorModuloGrupoOpcao.Add(241, GrupoOpcao)

            ListaCursos.Add("810#12#100##13")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2929))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2930))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2931))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2932))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2933))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2934))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(810, GrupoOpcao)

            ' From here the last field of the entries changes from 13 to 6, and from entry 16
            ' onward it is 14.
            ListaCursos.Add("376#13#200##6")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                ' The codes are not one run: 1939 and 1944 sit between the 514x codes, and each id
                ' lands at its written position.
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5019))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5142))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5143))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1939))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5144))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5145))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5146))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5147))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1944))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5148))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(376, GrupoOpcao)

            ListaCursos.Add("634#14#200##6")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1946))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1947))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1948))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1949))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1950))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1951))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1952))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1953))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(634, GrupoOpcao)

            ListaCursos.Add("870#15#100##6")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5029))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5030))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5031))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5032))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5033))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5034))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5035))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(870, GrupoOpcao)

            ListaCursos.Add("716#16#300##14")
            GrupoOpcao = New List(Of Integer)
            ' Creates nine modules whose last argument, 5718 to 5726, is the code that the lookups
            ' just below read back. The creation calls therefore have to come before those
            ' lookups. These calls sit inside the zero-row branch, so they run only when the
            ' course itself is being created.
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(1, "1", "Técnica de Dança Moderna", 85, 5718)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(2, "2", "Técnica de Dança Contemporânea I", 85, 5719)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(3, "3", "Laboratório I", 85, 5720)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(4, "4", "Técnica de Dança Contemporânea II", 104, 5721)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(5, "5", "Técnica de Dança Contemporânea III", 103, 5722)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(6, "6", "Laboratório II", 103, 5723)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(7, "7", "Técnica de Dança Contemporânea IV", 133, 5724)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(8, "8", "Técnica de Dança Contemporânea V", 131, 5725)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(9, "9", "Laboratório III", 131, 5726)
            ' The ids are read back in the same order the modules were created, giving one id per
            ' new module.
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5718))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5719))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5720))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5721))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5722))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5723))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5724))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5725))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5726))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(716, GrupoOpcao)

            ListaCursos.Add("871#17#230##14")
            GrupoOpcao = New List(Of Integer)
            ' Same pattern as the block for key 716: six modules with codes 5727 to 5732 are
            ' created first, then resolved into the list for key 871.
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(1, "1", "Corpo, Voz e Movimento", 20, 5727)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(2, "2", "Improvisação", 20, 5728)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(3, "3", "Improvisação e Composição", 20, 5729)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(4, "4", "Poéticas coreográficas", 20, 5730)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(5, "5", "Produção I", 30, 5731)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(6, "6", "Produção II", 30, 5732)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5727))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5728))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5729))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5730))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5731))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5732))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(871, GrupoOpcao)

            ListaCursos.Add("868#18#350##14")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                ' The group for key 868 takes the 20 codes 4927 to 4946 plus 5625 and 5626, for 22
                ' ids in all.
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4927))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4928))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4929))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4930))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4931))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4932))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4933))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4934))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4935))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4936))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4937))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4938))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4939))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4940))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4941))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4942))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4943))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4944))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4945))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4946))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5625))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5626))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(868, GrupoOpcao)

            ListaCursos.Add("323#19#420##14")
            GrupoOpcao = New List(Of Integer)
            With GrupoOpcao
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4871))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4872))
                .Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4873))
            End With
            ListaModulosPorModuloGrupoOpcao.Add(323, GrupoOpcao)

            ' Both collections are complete at this point: 19 entries in ListaCursos and 19 keys
            ' in the dictionary. The returned integer is used as the key to load the new course
            ' record.
            Dim IDCurso As Integer = Actualizacoes_Funcoes.CriaNovoCurso(NomeProvider, 1, CodigoCurso, AnoInicial, Duracao, FK_SistemaEnsino, FK_NivelEnsino, ListaCursos, ListaModulosPorModuloGrupoOpcao)

            ' Loads the course just created so that fields not passed to CriaNovoCurso can be set
            ' on it.
            Dim Cursos As New DAL.Curso(IDCurso)

            ' Cod_Me and Portaria are written after creation because CriaNovoCurso takes no
            ' argument for them. Save persists both values to the loaded record.
            Cursos.Cod_Me = 212210
            Cursos.Portaria = ""
            Cursos.Save()

        End If

    End Sub

    ''' <summary>
    ''' Adds a D_SituacaoMatricula row with the caller's own key, but only when no row already has
    ''' that key. Sigla and Descricao are not compared, so an existing row with different text is
    ''' left untouched.
    ''' </summary>
    Public Shared Sub CriaNovaSituacaoMatricula(ByVal NomeProvider As String, ByVal IDSituacao As Integer, ByVal Sigla As String, ByVal Descricao As String)
        Dim strSQL As String = ""

        ' The lookup matches on the primary key alone, and GROUP BY reduces the result to at most
        ' one row.
        strSQL = "SELECT PK_SituacaoMatricula FROM D_SituacaoMatricula WHERE (PK_SituacaoMatricula = " & IDSituacao & ") GROUP BY PK_SituacaoMatricula"

        Dim ds As DataSet
        ds = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        If ds.Tables(0).Rows.Count = 0 Then
            ' IDENTITY_INSERT has to be ON to write an explicit value into the identity key.
            ' Sending ON, INSERT and OFF as one batch through a single ExecuteSQL call keeps all
            ' three steps together. Single quotes in Sigla and Descricao are doubled so the text
            ' stays inside its quoted SQL literal.
            strSQL = "SET IDENTITY_INSERT D_SituacaoMatricula ON; INSERT INTO D_SituacaoMatricula (PK_SituacaoMatricula, Abreviatura, Descricao) VALUES (" & IDSituacao & ", '" & Replace(Sigla, "'", "''") & "', '" & Replace(Descricao, "'", "''") & "'); SET IDENTITY_INSERT D_SituacaoMatricula OFF"
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

            ' The new situation is linked only to FK_NivelEnsino 2. This insert runs only in the
            ' branch where the situation itself was just created, so a situation that already
            ' existed never gets the link added here.
            strSQL = "INSERT INTO D_SituacaoMatriculaNivelEnsino ( FK_SituacaoMatricula, FK_NivelEnsino) VALUES (" & IDSituacao & ", 2)"
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
        End If
    End Sub

    ''' <summary>
    ''' Empties the four SMTP columns of D_Configuracao when any row has LoginSMTP equal to the
    ''' fixed login in the query.
    ''' </summary>
    Public Shared Sub LimpaCamposEmailConfiguracao(ByVal NomeProvider As String)
        Dim strSQL As String = ""

        strSQL = "SELECT PK_Configuracao FROM D_Configuracao WHERE (LoginSMTP = 'sender@mailer.example') GROUP BY PK_Configuracao"

        Dim ds As DataSet
        ds = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        ' Any count above zero triggers the update. After a run LoginSMTP is blank, so a later
        ' call finds no match and writes nothing.
        If ds.Tables(0).Rows.Count > 0 Then
            ' The UPDATE has no WHERE clause, so once one row matches, the SMTP, LoginSMTP,
            ' PasswSMTP and PortaSMTP columns are cleared on every row of D_Configuracao.
            strSQL = "UPDATE D_Configuracao SET SMTP = '', LoginSMTP = '', PasswSMTP = '', PortaSMTP = '' "
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
        End If

    End Sub

    ''' <summary>
    ''' Makes sure each D_AnoLectivo row with Ano of 2012 or later has D_AnoLectivoTempoLectivo rows
    ''' with Tempo 16 to 25. It inserts only the numbers that are missing for each year.
    ''' </summary>
    Public Shared Sub CriaTemposLetivos(ByVal NomeProvider As String)
        Dim strSQL As String = ""

        ' This query has no GROUP BY, so each matching year yields one row and one pass of the
        ' outer loop. An empty result means nothing is written.
        strSQL = "SELECT PK_AnoLectivo FROM D_AnoLectivo WHERE (Ano >= 2012)"

        Dim ds As DataSet
        ds = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        For Each rowItem As DataRow In ds.Tables(0).Rows
            ' Runs through ten Tempo values inclusive. For example, two qualifying years mean 20
            ' existence queries and at most 20 inserts, and a year that already holds 16 to 20
            ' gets only 21 to 25.
            For tempos As Integer = 16 To 25

                ' Both the Tempo number and the year key must match. CInt converts the DataRow
                ' value, which arrives as Object, for concatenation into the SQL text.
                Dim strSQL1 As String = "SELECT PK_AnoLectivoTempoLectivo FROM D_AnoLectivoTempoLectivo WHERE (Tempo = " & tempos & ") AND (FK_AnoLectivo = " & CInt(rowItem("PK_AnoLectivo")) & ") GROUP BY PK_AnoLectivoTempoLectivo"

                Dim ds1 As DataSet
                ds1 = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL1)

                If ds1.Tables(0).Rows.Count = 0 Then
                    ' New rows get empty strings for HoraInicio and HoraTermo, and existing rows
                    ' are never changed.
                    Dim strSQL2 As String = "INSERT INTO D_AnoLectivoTempoLectivo (FK_AnoLectivo, Tempo, HoraInicio, HoraTermo) VALUES (" & CInt(rowItem("PK_AnoLectivo")) & ", " & tempos & ", '', '') "
                    Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL2)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Adds a T_CODIGOS_POSTAIS row for the given CP4, CP3 and locality unless an identical triple
    ''' already exists. Each value has its single quotes doubled before going into a quoted SQL
    ''' literal, in both the lookup and the insert.
    ''' </summary>
    Public Shared Sub CriaCodigosPostais(ByVal NomeProvider As String, ByVal CP4 As String, ByVal CP3 As String, ByVal CPLocalidade As String)
        Dim strSQL As String = ""
        ' All three fields must match, so the same CP4 and CP3 with a different Localidade counts
        ' as absent and gets its own row.
        strSQL = "SELECT ID FROM T_CODIGOS_POSTAIS WHERE (Codigo = '" & Replace(CP4, "'", "''") & "') AND (CP3 = '" & Replace(CP3, "'", "''") & "') AND (Localidade = '" & Replace(CPLocalidade, "'", "''") & "') GROUP BY ID"

        Dim ds As DataSet
        ds = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        If ds.Tables(0).Rows.Count = 0 Then
            ' IDCodigoPostal_Winga and Antigos are always written as 0, and only the three caller
            ' values vary.
            Dim strSQL_CP4 As String = "INSERT INTO T_CODIGOS_POSTAIS (IDCodigoPostal_Winga, Codigo, CP3, Localidade, Antigos) VALUES (0, '" & Replace(CP4, "'", "''") & "', '" & Replace(CP3, "'", "''") & "', '" & Replace(CPLocalidade, "'", "''") & "', 0) "
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL_CP4)
        End If

    End Sub

    ''' <summary>
    ''' Adds a D_TipoFalta row for the given TipoFalta number unless one with that number already
    ''' exists.
    ''' </summary>
    Public Shared Sub CriaTipoFalta(ByVal NomeProvider As String, ByVal Tipo As Integer, ByVal Letra As String, ByVal Descricao As String)
        Dim strSQL As String = ""

        ' Only the number is checked. If a row with this TipoFalta already exists, the routine
        ' writes nothing, and a differing Letra or Descricao on that row is left as it is.
        strSQL = "SELECT PK_TipoFalta FROM D_TipoFalta WHERE (TipoFalta = " & Tipo & ") GROUP BY PK_TipoFalta"

        Dim ds As DataSet
        ds = Actualizacoes_Funcoes.GetDataSet(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        If ds.Tables(0).Rows.Count = 0 Then
            ' Letra and Descricao have single quotes doubled, while Tipo is an Integer and goes
            ' into the SQL unquoted.
            Dim strSQL_TipoFalta As String = "INSERT INTO D_TipoFalta (TipoFalta, Letra, Descricao) VALUES (" & Tipo & ", '" & Replace(Letra, "'", "''") & "', '" & Replace(Descricao, "'", "''") & "') "
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL_TipoFalta)
        End If
    End Sub

End Class
