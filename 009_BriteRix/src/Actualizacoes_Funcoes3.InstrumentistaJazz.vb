' Patches curriculum data in the database behind a named SubSonic provider. Two small routines
' build UPDATE statements as strings and run them through Actualizacoes_Funcoes.ExecuteSQL on the
' provider's default connection string. The larger routine builds a whole course. It first queries
' C_Curso for a course with the same name, start year, duration, teaching system and level, and
' returns if one is found. Otherwise it fills a list of '#'-separated discipline entries and a
' dictionary from discipline ID to module IDs, passes both to CriaNovoCurso, then loads the new
' course as DAL.Curso to set two more fields and save. Module IDs come from
' DaIDModuloPeloCodigoInterno, so lookups of codes given to CriaNovoModuloCurricular run only
' after those calls.
Imports SubSonic

Partial Public Class Actualizacoes_Funcoes3

    ''' <summary>
    ''' Corrige carga horária da matriz de um determinado curso
    ''' </summary>
    Public Shared Sub CorrigeCargaHorariaMatriz(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal IDDisciplina As Integer, ByVal Ordem As Integer, ByVal Horas As Double)
        ' Both UPDATE statements below target the single matrix row found here from course,
        ' discipline and order. The matrix total and the distribution maximum therefore end up
        ' with the same Horas value.
        Dim IDMatriz As Integer = DaIDMatrizPeloCursoDisciplina(NomeProvider, IDCurso, IDDisciplina, Ordem)
        ' CStr formats Horas with the current culture. Under a culture whose decimal separator is
        ' a comma, 37.5 becomes "37,5", which SQL would read as two values. The Replace turns it
        ' into "37.5" so the statement carries a single number.
        Dim sql As String = "UPDATE C_MatrizCurricular SET CargaHorariaTotal = " & Replace(CStr(Horas), ",", ".") & " WHERE (PK_MatrizCurricular = " & IDMatriz & ")"
        ' Each statement is sent in its own ExecuteSQL call, so the matrix update is already
        ' applied before the distribution update runs.
        Call Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, sql)

        ' Applies the same hours to every C_DistribuicaoCurricular row that references this
        ' matrix, not to a single distribution row.
        Dim sql2 As String = "UPDATE C_DistribuicaoCurricular SET CargaHorariaMaxima = " & Replace(CStr(Horas), ",", ".") & " WHERE (FK_MatrizCurricular = " & IDMatriz & ")"
        Call Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, sql2)
    End Sub

    ''' <summary>
    ''' Corrige codigo do curso do MISI
    ''' </summary>
    Public Shared Sub CorrigeCodigoCursoMISI(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal CodME As Integer)
        ' Both values are integers concatenated straight into the statement. An IDCurso with no
        ' matching PK_Curso makes the UPDATE affect zero rows rather than fail.
        Dim sql As String = "UPDATE C_Curso SET Cod_ME = " & CodME & " WHERE (PK_Curso = " & IDCurso & ")"
        Call Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, sql)
    End Sub


    ''' <summary>
    ''' Creates the course only when the duplicate check below finds nothing. On a second run it
    ''' returns before any discipline, module or course is created. The steps run in a fixed order:
    ''' check, build the discipline entries and module lists, create the course, then patch the
    ''' saved course record.
    ''' </summary>
    Public Shared Sub CriaNovoCursoInstrumentistaJazz20112012(ByVal NomeProvider As String)
        '
        ' - Criar um curso com os seguintes elementos (ano inicial 2011 - Lei 11/85):
        '   I) Curso Geral:
        '   1 - Piano (electivo)
        '   2 - Instrumento
        '   3 - Combo
        '   4 - Orquestra de Jazz e Naipe
        '   5 - Técnicas de Improvisação
        '   6 - Ensemble
        '   +
        '   7 - Prática de Leitura
        '   Música de Canto Coral

        Dim IDCurso As Integer
        ' Used only at the end, to reload the course created by CriaNovoCurso and set fields that
        ' are not passed to that call.
        Dim objC As DAL.Curso

        ' Each entry has five fields split by '#', as the trailing note labels them. A field may
        ' be empty: "578#1#320##13" carries no fourth value. The first field must equal the
        ' dictionary key holding that discipline's modules.
        Dim lista_dis As New List(Of String)   'Id_Disciplina#Ordem#nr_Horas#Portaria#ID_NivelDificuldade
        ' Reassigned to a New list before each discipline. Reusing one instance would make every
        ' dictionary entry point at the same, growing list.
        Dim lista_modulos As List(Of Integer)
        ' Keyed by discipline ID. Dictionary.Add throws on a key that is already present, so each
        ' discipline can be added only once in this method.
        Dim dic_lista_modulos As New Dictionary(Of Integer, List(Of Integer))
        Dim ds_check As DataSet
        Dim strsql As String = ""

        Dim IDDisciplina As Integer = 0
        Dim nome_curso As String = "Instrumentista de Jazz (A Partir De 2011/2012)"
        ' Name, start year, duration, teaching system and level together form the key of the
        ' duplicate check and are also passed to CriaNovoCurso. If any of them changes after the
        ' course exists, the check no longer finds it, and a second course is created.
        Dim ano_inicial_curso As Integer = 10
        Dim duracao_curso As Integer = 3
        Dim sistema_ensino_curso As Integer = 2
        Dim nivel_ensino_curso As Integer = 5

            '- verifica se já existe este curso
            strsql = ""
            ' Only PK_Curso is selected, because the result is used purely to test whether any row
            ' exists.
            strsql &= "SELECT PK_Curso "
            strsql &= "FROM C_Curso "
            ' The name is placed inside single quotes as a literal, so it must not contain a quote
            ' character. The numeric criteria are concatenated unquoted.
            strsql &= "WHERE (Nome = '" & nome_curso & "') AND (AnoInicial = " & ano_inicial_curso & ") AND (Duracao = " & duracao_curso & ") "
            strsql &= "AND (FK_SistemaEnsino = " & sistema_ensino_curso & ") AND (FK_NivelEnsino = " & nivel_ensino_curso & ") "
            ' GROUP BY folds repeated keys into one row each. The test below only asks whether the
            ' count is zero.
            strsql &= "GROUP BY PK_Curso"
            ' Runs on the provider's connection string, the same database that CriaNovoCurso
            ' receives through NomeProvider.
            ds_check = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, strsql)
            ' Any matching row means the course already exists, so the method leaves with nothing
            ' written.
            If ds_check.Tables(0).Rows.Count <> 0 Then               'se encontrou é pq já existe
                ' Leaving here, before the first CriaNovaDisciplina call, keeps a rerun from
                ' creating extra disciplines and modules.
                Exit Sub
            End If

            '----------------------------------------------- DISCIPLINAS PARA ESTE CURSO ------------------------------------------------------------
            lista_dis.Add("578#1#320##13")
            ' These module IDs are literal values placed in the list directly. The lists built
            ' further down instead resolve each ID from an internal code.
            lista_modulos = New List(Of Integer) From {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}
            dic_lista_modulos.Add(578, lista_modulos)
            ' The order field counts up by one per entry, from 1 here to 20 for the last entry.
            lista_dis.Add("401#2#220#21#13")
            lista_modulos = New List(Of Integer)
            ' Resolves an internal module code to its module ID. No provider name is passed,
            ' unlike the UPDATE routines above.
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
            dic_lista_modulos.Add(401, lista_modulos)
            lista_dis.Add("333#3#220#21#13")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
            dic_lista_modulos.Add(333, lista_modulos)
            lista_dis.Add("275#4#220#21#13")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))
            dic_lista_modulos.Add(275, lista_modulos)
            lista_dis.Add("20#5#220#21#13")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))
            dic_lista_modulos.Add(20, lista_modulos)
            lista_dis.Add("399#6#220#21#13")
            ' Literal IDs again, with no code lookup.
            lista_modulos = New List(Of Integer) From {89, 90, 91, 92, 93, 94, 95, 96, 97}
            dic_lista_modulos.Add(399, lista_modulos)
            lista_dis.Add("331#7#220#21#13")
            lista_modulos = New List(Of Integer) From {98, 99, 100, 101, 102, 103, 104, 105, 106}
            dic_lista_modulos.Add(331, lista_modulos)
            lista_dis.Add("274#8#220#21#13")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
            dic_lista_modulos.Add(274, lista_modulos)
            lista_dis.Add("17#9#220#21#13")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
            dic_lista_modulos.Add(17, lista_modulos)
            ' The fourth field is empty for this entry, as it is for the entries at orders 11 to
            ' 20.
            lista_dis.Add("63#10#220##13")
            lista_modulos = New List(Of Integer) From {107, 108, 109, 110, 111, 112}
            dic_lista_modulos.Add(63, lista_modulos)
            lista_dis.Add("241#11#140##13")
            ' List order is kept exactly as written, so 125 is placed after 128 rather than in
            ' numeric order.
            lista_modulos = New List(Of Integer) From {113, 114, 115, 116, 117, 118, 119, 120, 121, 122, 123, 124, 126, 127, 128, 125}
            dic_lista_modulos.Add(241, lista_modulos)
            lista_dis.Add("810#12#100##13")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2929))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2930))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2931))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2932))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2933))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2934))
            dic_lista_modulos.Add(810, lista_modulos)
            ' The fifth field here is 6, while the entries above use 13.
            lista_dis.Add("376#13#200##6")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5019))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5142))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5143))
            ' Codes 1939 and 1944 sit among the 5142–5148 range, and their position in the list
            ' follows the order written here.
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1939))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5144))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5145))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5146))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5147))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1944))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5148))
            dic_lista_modulos.Add(376, lista_modulos)
            ' The codes 5184 to 5190 are also used for discipline 877 below. Each discipline gets
            ' its own List, so the same module IDs appear under two dictionary keys.
            lista_dis.Add("876#14#150##6")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5184))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5185))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5186))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5187))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5188))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5189))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5190))
            dic_lista_modulos.Add(876, lista_modulos)
            ' Repeats the seven modules of 876 and adds the codes 5191, 5192 and 5565, giving ten
            ' modules in all.
            lista_dis.Add("877#15#150##14")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5184))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5185))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5186))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5187))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5188))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5189))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5190))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5565))
            dic_lista_modulos.Add(877, lista_modulos)
            '----- Instrumento/Jazz -----
            IDDisciplina = Actualizacoes_Funcoes.CriaNovaDisciplina("Instrumento - Jazz", "Inst. Jz")
            ' The integer ID returned by CriaNovaDisciplina is turned into text by concatenation.
            ' A returned 900, for example, gives the entry "900#16#300##14".
            lista_dis.Add(IDDisciplina & "#16#300##14")
            lista_modulos = New List(Of Integer)
            ' The last argument is the internal code that the lookups below use to find the
            ' module. The fourth argument is hours: 50 × 5 + 25 + 25 = 300, which matches the 300
            ' in this discipline's entry.
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(1, "1", "Jazz nos anos 20 e 30 (Blues, Dixieland)", 50, 5672)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(2, "2", "Jazz nos anos 40 e 50 (Bebop)", 50, 5673)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(3, "3", "Jazz nos anos 40 e 50 (Bebop e Cool)", 50, 5674)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(4, "4", "Jazz nos anos 60 (Hard Bop)", 50, 5675)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(5, "5", "Jazz a partir dos anos 70 (Electric Jazz, Jazz-Fusão, Latin-Jazz)", 50, 5676)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(6, "6", "Jazz a partir dos anos 70 (Free Jazz)", 25, 5677)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(7, "7", "Módulo Opcional", 25, 5678)
            ' These lookups come after the seven create calls, so each code already has a module
            ' to resolve.
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5672))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5673))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5674))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5675))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5676))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5677))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5678))
            ' The key is the same freshly returned ID written into the entry above, which keeps
            ' the list and the dictionary aligned.
            dic_lista_modulos.Add(IDDisciplina, lista_modulos)

            '----- Combo -----
            IDDisciplina = Actualizacoes_Funcoes.CriaNovaDisciplina("Combo", "Combo")
            ' The 230 hours equal the sum of the nine modules below: 25 × 6 + 30 + 25 + 25 = 230.
            lista_dis.Add(IDDisciplina & "#17#230##14")
            lista_modulos = New List(Of Integer)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(1, "1", "Blues e Dixieland", 25, 5679)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(2, "2", "Bebop (Básico)", 25, 5680)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(3, "3", "Bebop (Avançado)", 25, 5681)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(4, "4", "Cool", 25, 5682)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(5, "5", "Hard Bop (Básico)", 25, 5683)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(6, "6", "Hard Bop (Avançado)", 25, 5684)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(7, "7", "Latin-JAzz, Electric-Jazz, Jazz-Fusão", 30, 5685)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(8, "8", "Free Jazz", 25, 5686)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(9, "9", "Funcionamento e Dinâmicas de Grupo", 25, 5687)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5679))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5680))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5681))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5682))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5683))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5684))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5685))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5686))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5687))
            dic_lista_modulos.Add(IDDisciplina, lista_modulos)

            '----- Orquestra de Jazz e Naipe -----
            IDDisciplina = Actualizacoes_Funcoes.CriaNovaDisciplina("Orquestra de Jazz e Naipe", "O.J.N.")
            ' The 350 hours equal the sum of the fourteen modules below: 14 × 25 = 350.
            lista_dis.Add(IDDisciplina & "#18#350##14")
            lista_modulos = New List(Of Integer)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(1, "1", "Swing (Orquestra de Jazz) - Básico", 25, 5688)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(2, "2", "Jazz-Fusão (Orquestra de Jazz) - Básico", 25, 5689)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(3, "3", "Jazz Contemporâneo (Orquestra de Jazz) - Básico", 25, 5690)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(4, "4", "Swing (Orquestra de Jazz) - Intermédio", 25, 5691)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(5, "5", "Jazz-Fusão (Orquestra de Jazz) - Intermédio", 25, 5692)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(6, "6", "Jazz Contemporâneo (Orquestra de Jazz) - Intermédio", 25, 5693)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(7, "7", "Swing (Orquestra de Jazz) - Avançado", 25, 5694)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(8, "8", "Jazz-Fusão (Orquestra de Jazz) - Avançado", 25, 5695)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(9, "9", "JAzz Contemporâneo (Orquestra de Jazz) - Avançado", 25, 5696)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(10, "10", "Swing/Jazz-Fusão (Naipe) - Básico", 25, 5697)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(11, "11", "Jazz-Fusão/Jazz Contemporâneo (Naipe) - Básico", 25, 5698)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(12, "12", "Swing/Jazz-Fusão (Naipe) - Intermédio", 25, 5699)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(13, "13", "Jazz-Fusão/Jazz Contemporâneo (Naipe) - Intermédio", 25, 5700)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(14, "14", "Swing/Jazz-Fusão/Jazz Contemporâneo (Naipe) - Avançado", 25, 5701)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5688))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5689))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5690))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5691))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5692))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5693))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5694))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5695))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5696))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5697))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5698))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5699))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5700))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5701))
            dic_lista_modulos.Add(IDDisciplina, lista_modulos)

            '----- Técnicas de Improvisação -----
            IDDisciplina = Actualizacoes_Funcoes.CriaNovaDisciplina("Técnicas de Improvisação", "T. Imp.")
            ' The 300 hours equal the sum of the twelve modules below: 12 × 25 = 300.
            lista_dis.Add(IDDisciplina & "#19#300##14")
            lista_modulos = New List(Of Integer)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(1, "1", "Improvisação Estilística - Blues e Dixieland", 25, 5702)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(2, "2", "Treino Auditivo - Básico", 25, 5703)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(3, "3", "Improvisação Estilística - Bebop Básico", 25, 5704)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(4, "4", "Harmonia Jazz - Básico", 25, 5705)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(5, "5", "Improvisação Estilística - Bebop Avançado", 25, 5706)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(6, "6", "Treino Auditivo - Intermédio", 25, 5707)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(7, "7", "Improvisação Estilística - Hard Bop", 25, 5708)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(8, "8", "Harmonia Jazz - Intermédio", 25, 5709)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(9, "9", "Improvisação Estilística - Jazz-Fusão e Free Jazz", 25, 5710)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(10, "10", "Treino Auditivo - Avançado", 25, 5711)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(11, "11", "Improvisação Estilística - Jazz Contemporâneo", 25, 5712)
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(12, "12", "Harmonia Jazz - Avançado", 25, 5713)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5702))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5703))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5704))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5705))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5706))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5707))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5708))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5709))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5710))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5711))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5712))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5713))
            dic_lista_modulos.Add(IDDisciplina, lista_modulos)

            ' An existing discipline ID with three modules resolved from codes 4871 to 4873. It is
            ' the last entry, at order 20.
            lista_dis.Add("323#20#420##14")
            lista_modulos = New List(Of Integer)
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4871))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4872))
            lista_modulos.Add(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4873))
            dic_lista_modulos.Add(323, lista_modulos)

            '------------------------------------------------------------ CRIA CURSO COM TODAS AS DISCIPLINAS 
            IDCurso = Actualizacoes_Funcoes.CriaNovoCurso(NomeProvider, 1, nome_curso, ano_inicial_curso, duracao_curso, sistema_ensino_curso, nivel_ensino_curso, lista_dis, dic_lista_modulos)

            '--------------- codigo de portaria em falta - Cria Nova Portaria
            objC = New DAL.Curso(IDCurso)
            ' Set on the saved record afterwards because the CriaNovoCurso call above has no
            ' parameter for it.
            objC.Cod_Me = 212212
            objC.Portaria = "Portaria nº 888/2004 de 21 de Julho"
            ' Writes both assignments to the course record. Without Save, the values set on objC
            ' would not be persisted.
            objC.Save()

    End Sub


End Class
