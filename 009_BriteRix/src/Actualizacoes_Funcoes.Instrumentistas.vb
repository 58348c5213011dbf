' Adds two fixed instrumentalist courses, wind-and-percussion and strings-and-keyboard, to the
' database reached through a named SubSonic provider. Each method first queries C_Curso for a row
' with the same Nome, AnoInicial, Duracao, FK_SistemaEnsino and FK_NivelEnsino, and returns with
' nothing changed if one exists. Otherwise it builds two parallel structures: a list of
' '#'-separated plan entries, and a dictionary from discipline code to module IDs keyed by each
' entry's first field. New disciplines, and in the first method new curricular modules, are
' created along the way. Both structures then go to CriaNovoCurso, and the returned course ID is
' reopened to set Cod_Me.
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports BriteRix.DAL
Imports BriteRix.DAL.Utils
Imports SubSonic
Imports BriteRix.DAL.MD5
Imports ServiceStack.Text


Partial Public Class Actualizacoes_Funcoes

#Region "Criar Cursos"
   ''' <summary>
   ''' The existence check comes before any CriaNovaDisciplina or CriaNovoModuloCurricular call, so
   ''' a repeat call for the same provider returns before creating anything.
   ''' </summary>
   Public Shared Sub CriaNovoCursoInstrumentistaSoproPercursao(ByVal NomeProvider As String)
      Dim ListaPlanoCurso As New List(Of String)
      Dim Map_Plano_Modulos As New Dictionary(Of Integer, List(Of Integer))
      Dim Lista_Modulos As New List(Of Integer)
      ' Reused for each discipline created below. Each new code is read into the plan entry and
      ' the dictionary key on consecutive lines before the next CriaNovaDisciplina call overwrites
      ' it.
      Dim Cod_Disciplina As Integer = 0
      Dim Nome_Curso As String
      Dim AnoInicial As Integer
      Dim Duracao As Integer
      Dim Sistema As Integer
      Dim Nivel As Integer
      Dim SQL As String
      Dim ds As DataSet

      '*******************************************************************
      '*                   Inicializar os Parametros
      '*******************************************************************
      Nome_Curso = "Instrumentista de Sopro e de Percursão (A Partir de 2006/2007)"
      ' These values and Nome_Curso feed both the existence query and the CriaNovoCurso call. They
      ' must stay identical in both places, or the check will not find the course it created and
      ' every run will add another one.
      AnoInicial = 10
      Duracao = 3
      Sistema = 2
      Nivel = 5

      '*******************************************************************
      '*                 Verificar se já existe o Curso
      '*******************************************************************
      SQL = ""
      ' The row contents are never read. GROUP BY PK_Curso gives one row per matching course, and
      ' only whether any row comes back decides what happens next.
      SQL = "SELECT PK_Curso "
      SQL = SQL & "FROM C_Curso "
      SQL = SQL & "WHERE (Nome = '" & Nome_Curso & "') AND (AnoInicial = " & AnoInicial & ") AND (Duracao = " & Duracao & ") AND (FK_SistemaEnsino = " & Sistema & ") AND (FK_NivelEnsino = " & Nivel & ") "
      SQL = SQL & "GROUP BY PK_Curso"
      ' CriaNovoCurso later receives the same NomeProvider, so the check searches the same
      ' database the course is written to.
      ds = GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
      ' Rows.Count is an Integer, and Visual Basic converts any nonzero value to True. One or more
      ' matching courses ends the method here; zero continues.
      If ds.Tables(0).Rows.Count Then Exit Sub

      '*******************************************************************
      '*                     Fazer a Lista do Plano de Curso
      '*******************************************************************
      '1 – Essenciais (13, 14, 20, 21, 274, 275, 331, 333, 399, 401)
      ListaPlanoCurso.Add("578#" & "1" & "#" & "320" & "##" & 13)
      'Lingua Portuguesa I primeiro Ciclo
      Lista_Modulos = New List(Of Integer) From {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}
      ' Each plan entry is paired with a dictionary Add keyed by the entry's first field, so
      ' "578#1#320##13" goes with key 578. The unquoted 13 on the line above is an Integer, but &
      ' turns it into the text "13", giving the same string as the quoted form elsewhere.
      ' Dictionary.Add throws on a duplicate key, so each code may appear only once per method.
      Map_Plano_Modulos.Add(578, Lista_Modulos)

      ' Entries 2 to 9 fill the fourth field with 21 and the third with 220. Entries written with
      ' "##" leave the fourth field empty between two separators.
      ListaPlanoCurso.Add("401#" & "2" & "#" & "220" & "#" & "21" & "#" & "13")
      'Educação Musical e Musicalização ( VI )
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330)}
      ' These IDs are resolved from internal codes 4325 to 4330 through
      ' DaIDModuloPeloCodigoInterno. The list for key 578 instead uses 1 to 12 directly as module
      ' IDs.
      Map_Plano_Modulos.Add(401, Lista_Modulos)

      ' The second field numbers the entries 1, 2, 3 … in the order they are added, reaching 20 at
      ' the last entry.
      ListaPlanoCurso.Add("333#" & "3" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical I ( VI )
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336)}
      Map_Plano_Modulos.Add(333, Lista_Modulos)

      ListaPlanoCurso.Add("275#" & "4" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical II ( VI )
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348)}
      Map_Plano_Modulos.Add(275, Lista_Modulos)

      ListaPlanoCurso.Add("20#" & "5" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical III ( VI )
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342)}
      Map_Plano_Modulos.Add(20, Lista_Modulos)

      ListaPlanoCurso.Add("399#" & "6" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical IV
      Lista_Modulos = New List(Of Integer) From {89, 90, 91, 92, 93, 94, 95, 96, 97}
      ' Keys 399 and 331 use literal module IDs, nine each: 89 to 97 and 98 to 106.
      Map_Plano_Modulos.Add(399, Lista_Modulos)

      ListaPlanoCurso.Add("331#" & "7" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical V
      Lista_Modulos = New List(Of Integer) From {98, 99, 100, 101, 102, 103, 104, 105, 106}
      Map_Plano_Modulos.Add(331, Lista_Modulos)

      ListaPlanoCurso.Add("274#" & "8" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical VI
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018)}
      ' Nine modules, resolved from internal codes 5010 to 5018.
      Map_Plano_Modulos.Add(274, Lista_Modulos)

      ListaPlanoCurso.Add("17#" & "9" & "#" & "220" & "#" & "21" & "#" & "13")
      'Análise e Técnica Vocal I
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009)}
      ' Key 17 takes the nine modules for internal codes 5001 to 5009.
      Map_Plano_Modulos.Add(17, Lista_Modulos)

      ' Keys 63 and 810 carry the same comment but are different codes, so they do not collide in
      ' the dictionary.
      ListaPlanoCurso.Add("63#" & "10" & "#" & "216" & "##" & 13)
      'Português
      Lista_Modulos = New List(Of Integer) From {107, 108, 109, 110, 111, 112}
      Map_Plano_Modulos.Add(63, Lista_Modulos)

      ListaPlanoCurso.Add("810#" & "11" & "#" & "100" & "##" & "13")
      'Português
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2929), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2930), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2931), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2932), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2933), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2934)}
      Map_Plano_Modulos.Add(810, Lista_Modulos)

      ListaPlanoCurso.Add("241#" & "12" & "#" & "140" & "##" & "13")
      'Matemática I
      Lista_Modulos = New List(Of Integer) From {113, 114, 115, 116, 117, 118, 119, 120, 121, 122, 123, 124, 126, 127, 128, 125}
      ' The list keeps its written order, with 125 placed after 128.
      Map_Plano_Modulos.Add(241, Lista_Modulos)

      ' From entry 13 onward the last field is 6 or 14 instead of 13.
      ListaPlanoCurso.Add("376#" & "13" & "#" & "200" & "##" & "6")
      'Cultura Musical
      '******************************************
      '*  Criar os Modulos da Cultura Musical
      '******************************************
      CriaNovoModuloCurricular(2, "2", "A Cultura do Senado", 6, 5142)
      ' The last argument of each call is the internal code looked up in the list below, so these
      ' calls must run before that lookup. The first arguments 2, 3, 5, 6, 7, 8 and 10 equal the
      ' positions those codes take in the list. Positions 1, 4 and 9 go to modules 5019, 1939 and
      ' 1944, which are looked up without being created here.
      CriaNovoModuloCurricular(3, "3", "A Cultura do Mosteiro", 15, 5143)
      CriaNovoModuloCurricular(5, "5", "A Cultura do Palácio", 21, 5144)
      CriaNovoModuloCurricular(6, "6", "A Cultura do Palco", 30, 5145)
      CriaNovoModuloCurricular(7, "7", "A Cultura do Salão", 30, 5146)
      CriaNovoModuloCurricular(8, "8", "A Cultura da Gare", 30, 5147)
      CriaNovoModuloCurricular(10, "10", "A Cultura do Espaço Virtual", 15, 5148)

      ' Ten modules for key 376, mixing the seven codes just created with three that must already
      ' resolve.
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5019), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5142), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5143), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1939), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5144), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5145), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5146), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5147), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1944), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5148)}
      Map_Plano_Modulos.Add(376, Lista_Modulos)

      ' CriaNovaDisciplina returns the code of the new discipline. That one value becomes both the
      ' entry's first field and the dictionary key, which keeps the pair in step. A returned code
      ' that matched a literal key in this method would make the Add throw.
      Cod_Disciplina = CriaNovaDisciplina("Teoria e Análise Musical", "T.A.M.")
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "14" & "#" & "150" & "##" & "6")
      ' A new List per entry is needed because the dictionary stores a reference. Reusing and
      ' clearing one list would leave every key pointing at the same modules. An empty list gives
      ' the entry no modules.
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      Cod_Disciplina = CriaNovaDisciplina("Física do Som", "Fis. Som")
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "15" & "#" & "150" & "##" & "6")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      Cod_Disciplina = CriaNovaDisciplina("Instrumentos", "Instru.")
      ' Entries 16 to 20 end with 14.
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "16" & "#" & "290" & "##" & "14")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      'Acustica de Instrumentos de Sopro (Podem selecionar um dos dois)
      ListaPlanoCurso.Add("126" & "#" & "17" & "#" & "180" & "##" & "14")
      ' Code 126 is entered literally with no modules.
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(126, Lista_Modulos)

      ' Entry 18 carries 480 in its third field, the largest value in this plan.
      Cod_Disciplina = CriaNovaDisciplina("Naipe e Orquestra", "Naipe Orq.")
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "18" & "#" & "480" & "##" & "14")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      Cod_Disciplina = CriaNovaDisciplina("Projectos Colectivos e Improvisação", "P.Col.Imp.")
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "19" & "#" & "230" & "##" & "14")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      ' The final entry maps key 323 to the modules for internal codes 4871 to 4873.
      ListaPlanoCurso.Add("323#" & "20" & "#" & "420" & "##" & "14")
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4871), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4872), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4873)}
      ' Twenty entries and twenty keys are now in place: thirteen literal keys, six created by
      ' CriaNovaDisciplina, and 126.
      Map_Plano_Modulos.Add(323, Lista_Modulos)
      '*******************************************************************
      '*                         Criar o Curso
      '*******************************************************************
      Dim Curso_ID As Integer = CriaNovoCurso(NomeProvider, 1, Nome_Curso, AnoInicial, Duracao, Sistema, Nivel, ListaPlanoCurso, Map_Plano_Modulos)

      '*******************************************************************
      '*                       Afectar o Curso Onix
      '*******************************************************************
      Dim C As New DAL.Curso(Curso_ID)
      ' DAL.Curso(Curso_ID) reopens the row that CriaNovoCurso just created. Cod_Me is set
      ' afterwards and persisted by Save. This method uses 212209 and the strings-and-keyboard
      ' method uses 212208.
      C.Cod_Me = 212209
      C.Save()

   End Sub
   ''' <summary>
   ''' Same flow as CriaNovoCursoInstrumentistaSoproPercursao. Entries 1 to 13 (keys 578 through
   ''' 376) and entry 20 (key 323) are the same there; entries 14 to 19 differ.
   ''' </summary>
   Public Shared Sub CriaNovoCursoInstrumentistaCordasTecla(ByVal NomeProvider As String)
      Dim ListaPlanoCurso As New List(Of String)
      Dim Map_Plano_Modulos As New Dictionary(Of Integer, List(Of Integer))
      Dim Lista_Modulos As New List(Of Integer)
      Dim Cod_Disciplina As Integer = 0
      Dim Nome_Curso As String
      Dim AnoInicial As Integer
      Dim Duracao As Integer
      Dim Sistema As Integer
      Dim Nivel As Integer
      Dim SQL As String
      Dim ds As DataSet

      '*******************************************************************
      '*                   Inicializar os Parametros
      '*******************************************************************
      Nome_Curso = "Instrumentista de Cordas e de Tecla (A Partir de 2006/2007)"
      ' AnoInicial, Duracao, Sistema and Nivel match the other method, so the two existence checks
      ' are told apart only by Nome_Curso.
      AnoInicial = 10
      Duracao = 3
      Sistema = 2
      Nivel = 5

      '*******************************************************************
      '*                 Verificar se já existe o Curso
      '*******************************************************************
      SQL = ""
      SQL = "SELECT PK_Curso "
      SQL = SQL & "FROM C_Curso "
      SQL = SQL & "WHERE (Nome = '" & Nome_Curso & "') AND (AnoInicial = " & AnoInicial & ") AND (Duracao = " & Duracao & ") AND (FK_SistemaEnsino = " & Sistema & ") AND (FK_NivelEnsino = " & Nivel & ") "
      SQL = SQL & "GROUP BY PK_Curso"
      ds = GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
      ' Any matching row ends the method before any discipline is created.
      If ds.Tables(0).Rows.Count Then Exit Sub

      '*******************************************************************
      '*                     Fazer a Lista do Plano de Curso
      '*******************************************************************
      '1 – Essenciais (13, 14, 20, 21, 274, 275, 331, 333, 399, 401)
      ListaPlanoCurso.Add("578#" & "1" & "#" & "320" & "##" & 13)
      'Lingua Portuguesa I primeiro Ciclo
      Lista_Modulos = New List(Of Integer) From {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}
      ' Plan entries and module lists from here through key 376 repeat the first method entry for
      ' entry.
      Map_Plano_Modulos.Add(578, Lista_Modulos)

      ListaPlanoCurso.Add("401#" & "2" & "#" & "220" & "#" & "21" & "#" & "13")
      'Educação Musical e Musicalização ( VI )
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330)}
      Map_Plano_Modulos.Add(401, Lista_Modulos)

      ListaPlanoCurso.Add("333#" & "3" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical I ( VI )
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336)}
      Map_Plano_Modulos.Add(333, Lista_Modulos)

      ListaPlanoCurso.Add("275#" & "4" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical II ( VI )
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348)}
      Map_Plano_Modulos.Add(275, Lista_Modulos)

      ListaPlanoCurso.Add("20#" & "5" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical III ( VI )
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342)}
      Map_Plano_Modulos.Add(20, Lista_Modulos)

      ListaPlanoCurso.Add("399#" & "6" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical IV
      Lista_Modulos = New List(Of Integer) From {89, 90, 91, 92, 93, 94, 95, 96, 97}
      Map_Plano_Modulos.Add(399, Lista_Modulos)

      ListaPlanoCurso.Add("331#" & "7" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical V
      Lista_Modulos = New List(Of Integer) From {98, 99, 100, 101, 102, 103, 104, 105, 106}
      Map_Plano_Modulos.Add(331, Lista_Modulos)

      ListaPlanoCurso.Add("274#" & "8" & "#" & "220" & "#" & "21" & "#" & "13")
      'Formação Musical VI
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018)}
      Map_Plano_Modulos.Add(274, Lista_Modulos)

      ListaPlanoCurso.Add("17#" & "9" & "#" & "220" & "#" & "21" & "#" & "13")
      'Análise e Técnica Vocal I
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009)}
      Map_Plano_Modulos.Add(17, Lista_Modulos)

      ' Again the unquoted 13 becomes "13" through &.
      ListaPlanoCurso.Add("63#" & "10" & "#" & "216" & "##" & 13)
      'Português
      Lista_Modulos = New List(Of Integer) From {107, 108, 109, 110, 111, 112}
      Map_Plano_Modulos.Add(63, Lista_Modulos)

      ListaPlanoCurso.Add("810#" & "11" & "#" & "100" & "##" & "13")
      'Português
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2929), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2930), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2931), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2932), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2933), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2934)}
      Map_Plano_Modulos.Add(810, Lista_Modulos)

      ListaPlanoCurso.Add("241#" & "12" & "#" & "140" & "##" & "13")
      'Matemática I
      Lista_Modulos = New List(Of Integer) From {113, 114, 115, 116, 117, 118, 119, 120, 121, 122, 123, 124, 126, 127, 128, 125}
      Map_Plano_Modulos.Add(241, Lista_Modulos)

      ' No CriaNovoModuloCurricular calls appear here. Internal codes 5142 to 5148 are only looked
      ' up, so those modules must already exist, for example from an earlier run of
      ' CriaNovoCursoInstrumentistaSoproPercursao.
      ListaPlanoCurso.Add("376#" & "13" & "#" & "200" & "##" & "6")
      'Cultura Musical
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5019), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5142), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5143), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1939), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5144), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5145), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5146), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5147), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1944), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5148)}
      ' Same ten-module list for key 376 as in the first method.
      Map_Plano_Modulos.Add(376, Lista_Modulos)

      'Introdução ao Violino I
      ListaPlanoCurso.Add("876" & "#" & "14" & "#" & "150" & "##" & "6")
      ' Keys 876 and 877 fill positions 14 and 15 literally, with no modules.
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(876, Lista_Modulos)

      'Introdução ao Piano I
      ListaPlanoCurso.Add("877" & "#" & "15" & "#" & "150" & "##" & "6")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(877, Lista_Modulos)

      ' The four disciplines created from here are added only when the course was missing, because
      ' the check above returns first. Their returned codes must not equal any literal key already
      ' added.
      Cod_Disciplina = CriaNovaDisciplina("Instrumentos (Específico e de Acompanhamento)", "Inst.E.A.")
      ' 270 in the third field, where the other method's entry 16 has 290.
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "16" & "#" & "270" & "##" & "14")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      Cod_Disciplina = CriaNovaDisciplina("Música de Câmara", "Mus.Câm.")
      ' Entry 17 here is a new discipline with 200. In the other method, position 17 holds the
      ' literal key 126 with 180.
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "17" & "#" & "200" & "##" & "14")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      Cod_Disciplina = CriaNovaDisciplina("Naipe, Orquestra e Prática de Acompanhamento", "N.Orq.P.A.")
      ' Entry 18 keeps 480, as in the other method.
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "18" & "#" & "480" & "##" & "14")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      Cod_Disciplina = CriaNovaDisciplina("Projectos Colectivos", "Proj. Col.")
      ' Entry 19 keeps 230 and ends in 14.
      ListaPlanoCurso.Add(Cod_Disciplina & "#" & "19" & "#" & "230" & "##" & "14")
      Lista_Modulos = New List(Of Integer)
      Map_Plano_Modulos.Add(Cod_Disciplina, Lista_Modulos)

      ' Entry 20 matches the first method: key 323 with internal codes 4871 to 4873.
      ListaPlanoCurso.Add("323#" & "20" & "#" & "420" & "##" & "14")
      Lista_Modulos = New List(Of Integer) From {Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4871), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4872), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4873)}
      ' Twenty entries and twenty keys again, now including 876 and 877 and four newly created
      ' disciplines.
      Map_Plano_Modulos.Add(323, Lista_Modulos)
      '*******************************************************************
      '*                         Criar o Curso
      '*******************************************************************
      Dim Curso_ID As Integer = CriaNovoCurso(NomeProvider, 1, Nome_Curso, AnoInicial, Duracao, Sistema, Nivel, ListaPlanoCurso, Map_Plano_Modulos)

      '*******************************************************************
      '*                       Afectar o Curso Onix
      '*******************************************************************
      Dim C As New DAL.Curso(Curso_ID)
      ' The created course is reopened by its ID and given 212208, written back by Save.
      C.Cod_Me = 212208
      C.Save()

   End Sub
#End Region


End Class
