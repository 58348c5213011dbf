Imports MilaLia.Core
Imports SubSonic


Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Creates one named table if the existence check does not find it, then runs that table's seed
    ''' rows or fill helper. Seed rows that need a school use school 1. VersaoWeb chooses between
    ''' writing failures to the update log and showing a message box, and it is passed on to one
    ''' seeding helper.
    ''' </summary>
    Public Shared Sub CriaTabela(ByVal NomeTabela As String, ByVal NomeProvider As String, Optional ByVal VersaoWeb As Boolean = False)
        ' The Try covers the existence check as well as the branch work. A lost connection or a
        ' failing lookup therefore lands in the same Catch as a failed CREATE, and it never
        ' reaches the caller as an exception.
        Try

            ' Leaving early when the table exists is what lets the upgrade call this for every
            ' table on every run. It also means the seed inserts and helper calls in each branch
            ' run only in the call that creates the table. If a seed step throws after the CREATE
            ' succeeded, the table stays with whatever rows were written, and later calls stop
            ' here without seeding it again.
            If VerificaExisteTabela(NomeTabela, NomeProvider) = True Then
                ' Exit Sub inside the Try leaves without entering the Catch. An existing table
                ' therefore produces no log entry and no message box, whatever VersaoWeb is.
                Exit Sub
            End If

            ' Sql is reused for every statement in a branch. In branches with seed rows, each
            ' INSERT overwrites the CREATE text after that text has already been sent. No
            ' statement is executed twice.
            Dim Sql As String

            ' There is no Case Else, so a name with no branch here creates nothing and raises no
            ' error. NomeTabela only reaches the SQL text inside a matching branch, so the
            ' concatenated table name is always one of these literal labels.
            Select Case NomeTabela

                ' Each label is compared with NomeTabela as a whole string. A name with a schema
                ' prefix, brackets or stray spaces matches no branch, and the call ends quietly
                ' after the existence check.
                Case "C_ConfiguracaoCurso"
                    ' Every table here follows the same shape. It has an INT IDENTITY primary key
                    ' and nullable columns, and usually the CreatedOn, CreatedBy, ModifiedOn and
                    ' ModifiedBy audit columns. The FK_ columns are plain INT with no FOREIGN KEY
                    ' constraint, so the schema does not check references. Each statement is a
                    ' separate ExecuteSQL call on the NomeProvider connection string.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ConfiguracaoCurso INT IDENTITY PRIMARY KEY, FK_Curso INT NULL, Curso1Ano INT NULL, Curso2Ano INT NULL, Curso3Ano INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ' DataService.GetInstance looks up the SubSonic provider registered under
                    ' NomeProvider, and DefaultConnectionString is that provider's connection
                    ' string. The lookup is repeated for every statement, but the name is the same
                    ' each time, so every statement of one call goes to the same database.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Rows here point at C_ConfiguracaoCurso through FK_ConfiguracaoCurso, and the two
                ' are matched by column name only. The three per-year hour columns use the same 1
                ' to 3 numbering as Curso1Ano to Curso3Ano in that table. HorasFixas is a separate
                ' FLOAT beside them.
                Case "C_ConfiguracaoCursoDisciplinas"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ConfiguracaoCursoDisciplinas INT IDENTITY PRIMARY KEY, FK_ConfiguracaoCurso INT NULL, FK_Disciplina INT NULL, HorasFixas FLOAT NULL, Ordem INT NULL, Horas1Ano FLOAT NULL, Horas2Ano FLOAT NULL, Horas3Ano FLOAT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table points at C_ConfiguracaoCursoDisciplinas through
                ' FK_ConfiguracaoCursoDisciplina, which is singular while that table's name is
                ' plural. Each of the three years has its own Ordem and Horas pair. Precedencias
                ' is free text of at most 50 characters, so nothing checks what it lists.
                Case "C_ConfiguracaoCursoDisciplinasModulos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ConfiguracaoCursoDisciplinasModulos INT IDENTITY PRIMARY KEY, FK_ConfiguracaoCursoDisciplina INT NULL, FK_ModuloCurricular INT NULL, Precedencias VARCHAR(50) NULL, Ordem1Ano INT NULL, Horas1Ano FLOAT NULL, Ordem2Ano INT NULL, Horas2Ano FLOAT NULL, Ordem3Ano INT NULL, Horas3Ano FLOAT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' AnoLectivo and Ano are plain INT columns, so the schema puts no range on either.
                ' Turma is text of up to 50 characters, not a key, so two rows may spell the same
                ' value differently.
                Case "C_AnoTurmaCurso"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_AnoTurmaCurso INT IDENTITY PRIMARY KEY, FK_ConfiguracaoCurso INT NULL, AnoLectivo INT NULL, Ano INT NULL, Turma VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FK_AnoTurmaCurso links each row to C_AnoTurmaCurso by column name. Horas and
                ' Tempos are FLOAT, so fractional values are kept. Turno is stored as text rather
                ' than as a key.
                Case "C_CurriculoTurma"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_CurriculoTurma INT IDENTITY PRIMARY KEY, FK_AnoTurmaCurso INT NULL, FK_Disciplina INT NULL, Ordem INT NULL, Horas FLOAT NULL, Tempos FLOAT NULL, Turno VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' BI is an INT. It holds whole numbers up to 2,147,483,647 and cannot keep leading
                ' zeros or letters. The phone columns are VARCHAR(50) and keep whatever text they
                ' are given. Inscrito is a BIT, which stores 0, 1 or NULL.
                Case "I_PreInscricaoAluno"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_PreInscricaoAluno INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, AnoLectivo INT NULL, Nome VARCHAR(255) NULL, BI INT NULL, DataNascimento DATETIME NULL, Residencia VARCHAR(255) NULL, FK_CodigoPostal INT NULL, Telefone VARCHAR(50) NULL, Telemovel VARCHAR(50) NULL, Email VARCHAR(255) NULL, Habilitacao VARCHAR(255) NULL, Pai VARCHAR(255) NULL, TelefonePai VARCHAR(50) NULL, Mae VARCHAR(255) NULL, TelefoneMae VARCHAR(50) NULL, FK_Curso INT NULL, Inscrito BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Email here is VARCHAR(50), narrower than the 255 used for Email in
                ' I_PreInscricaoAluno and D_Empresas, so a longer address does not fit this table.
                ' The Sexo columns allow two characters.
                Case "D_Escola"
                    ' The CREATE text is built in two pieces. The first ends with a comma and a
                    ' space, so the second must start directly with a column definition.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Escola INT IDENTITY PRIMARY KEY, FK_EscolaMISI INT NULL, CodCliente VARCHAR(50) NULL, FK_DRE INT NULL, FK_CAE INT NULL, Morada VARCHAR(255) NULL, FK_CodigoPostal INT NULL, Telefone VARCHAR(50) NULL, Telemovel VARCHAR(50) NULL, Fax VARCHAR(50) NULL, Email VARCHAR(50) NULL, PortariaEscola VARCHAR(50) NULL, DataPortaria DATETIME NULL, ObsPortaria VARCHAR(255) NULL, FK_Distrito INT NULL, FK_Concelho INT NULL, FK_Freguesia INT NULL, FK_OrgaoGestao INT NULL, NomeOrgaoGestao VARCHAR(255) NULL, SexoOrgaoGestao VARCHAR(2) NULL, FK_ServicosAdm INT NULL, NomeServicosAdm VARCHAR(255) NULL, SexoServicosAdm VARCHAR(2) NULL, "
                    ' NIF is an INT here, so it cannot hold a value above 2,147,483,647 or one
                    ' with a leading zero. NIB is text, which keeps its digits exactly as written.
                    ' The four audit columns close the column list.
                    Sql = Sql & "NIF INT NULL, NIB VARCHAR(50) NULL, FK_Natureza INT NULL, NumAlvara VARCHAR(50) NULL, InicioActividade DATETIME NULL, NomeImpressao VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "D_DRE"
                    ' D_DRE has only a key and a description, with no audit columns.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_DRE INT IDENTITY PRIMARY KEY, Descricao VARCHAR(255) NULL)"
                    ' InsereDREs writes into this table, so it must run after this CREATE. If the
                    ' CREATE throws, control jumps to the Catch and the helper is skipped.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    ' The default DRE rows are inserted right after the CREATE, and only when this
                    ' call created the table. D_CAE carries an FK_DRE column that holds these DRE
                    ' keys.
                    Actualizacoes_Funcoes2.InsereDREs(NomeProvider)

                ' Nothing here checks that D_DRE already exists. The order in which callers invoke
                ' this method decides whether the DRE rows are in place before InsereCAEs fills
                ' this table.
                Case "D_CAE"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_CAE INT IDENTITY PRIMARY KEY, Descricao VARCHAR(255) NULL, FK_DRE INT NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Actualizacoes_Funcoes2.InsereCAEs(NomeProvider)

                ' D_SAE has the same two-column shape as D_DRE: a key and a description with no
                ' audit columns. InsereSAEs fills it only in the call that creates it.
                Case "D_SAE"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_SAE INT IDENTITY PRIMARY KEY, Descricao VARCHAR(255) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Actualizacoes_Funcoes2.InsereSAEs(NomeProvider)

                ' CodigoDAPP is an extra INT beside the description. InsereOrgaos runs right after
                ' the CREATE and is the only code in this method that writes to the table.
                Case "D_OrgaoGestao"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_OrgaoGestao INT IDENTITY PRIMARY KEY, Descricao VARCHAR(255) NULL, CodigoDAPP INT NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Actualizacoes_Funcoes2.InsereOrgaos(NomeProvider)

                ' DescricaoSumario is TEXT, a large-object type that SQL Server cannot compare
                ' with = or use in ORDER BY or GROUP BY without a cast. DataSumario and
                ' DataGravacao are separate DATETIME columns, so the day of the entry and the
                ' moment of writing are stored apart.
                Case "P_ProfessorSumario"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProfessorSumario INT IDENTITY PRIMARY KEY, FK_Professor INT NULL, DataSumario DATETIME NULL, FK_TempoLectivo INT NULL, FK_Turma INT NULL, FK_OfertaTurno INT NULL, FK_Disciplina INT NULL, NumeroSumario INT NULL, DescricaoSumario TEXT NULL, DataGravacao DATETIME NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The key column is PK_ProfessorSintese, singular, while the table name is plural.
                ' The key name therefore cannot be built by putting PK_ in front of the table
                ' name. The three periods each get a Dificuldade and Estrategia pair of TEXT
                ' columns, numbered 1 to 3.
                Case "P_ProfessorSinteses"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProfessorSintese INT IDENTITY PRIMARY KEY, FK_Professor INT NULL, FK_Matricula INT NULL, FK_LinhaMatricula INT NULL, FK_Turma INT NULL, FK_OfertaTurno INT NULL, FK_Disciplina INT NULL, Dificuldade1Periodo TEXT NULL, Estrategia1Periodo TEXT NULL, Dificuldade2Periodo TEXT NULL, Estrategia2Periodo TEXT NULL, Dificuldade3Periodo TEXT NULL, Estrategia3Periodo TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Again the key is singular, PK_ProfessorSinteseFalta. FK_ProfessorSintese matches
                ' the key column of P_ProfessorSinteses by name. Periodo and TotalDias are plain
                ' INT columns with no range check.
                Case "P_ProfessorSintesesFaltas"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProfessorSinteseFalta INT IDENTITY PRIMARY KEY, FK_ProfessorSintese INT NULL, FK_TipoFalta INT NULL, Periodo INT NULL, TotalDias INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FK_Escola is part of this table, so each seeded criterion belongs to one school.
                ' Rows for another school would need their own inserts; nothing here copies the
                ' set.
                Case "D_AvaliacaoQualitativa"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_AvaliacaoQualitativa INT IDENTITY PRIMARY KEY, Tipo INT NULL, Descricao VARCHAR(50) NULL, FK_Escola INT NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' Seven criteria are inserted with Tipo 1 to 7, one statement per row, all
                    ' belonging to school 1. Tipo is an ordinary column, separate from the
                    ' identity key.
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (1, 'Capacidade de aquisição de conhecimentos', 1)"
                    ' Each INSERT names the table without the [dbo] prefix that the CREATE used.
                    ' SQL Server looks the name up in the connection user's default schema first
                    ' and then in dbo. The rows reach the new table as long as that default schema
                    ' holds no table with the same name.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (2, 'Capacidade de aplicação de conhecimentos', 1)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (3, 'Capacidade de iniciativa', 1)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    ' The space before the closing parenthesis means nothing to SQL, so this row
                    ' is built exactly like its neighbours.
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (4, 'Capacidade de comunicação',1 )"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (5, 'Capacidade de trabalho em equipa', 1)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (6, 'Capacidade de articulação com o meio envolvente', 1)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (7, 'Capacidade de concretização de projectos', 1)"
                    ' On an empty table these seven inserts receive identity keys 1 to 7, in the
                    ' same order as Tipo 1 to 7. Key and Tipo are equal only because both start at
                    ' 1 and rise by 1 together.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table has the same four columns as D_AvaliacaoQualitativa: a key, an INT
                ' Tipo, a 50-character description and a school.
                Case "D_TipoAvaliacaoQualitativa"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_TipoAvaliacaoQualitativa INT IDENTITY PRIMARY KEY, Tipo INT NULL, Descricao VARCHAR(50) NULL, FK_Escola INT NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' There are four rating levels, with Tipo 1 to 4, all for school 1. Rows of
                    ' M_EquipaPedagogicaSintesesAvaliacao pair one criterion with one of these
                    ' levels.
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (1, 'Não revela', 1)"
                    ' The literals have no N prefix. The accented text is therefore converted
                    ' through the database's code page before it reaches the VARCHAR column.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (2, 'Revela por vezes', 1)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (3, 'Revela', 1)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Tipo, Descricao, FK_Escola) VALUES (4, 'Não observado', 1)"
                    ' As with the criteria, the four inserts give keys 1 to 4 on an empty table,
                    ' the same numbers as Tipo.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FK_Matricula, FK_Turma and FK_Aluno are stored side by side in one row. With no
                ' constraints between them, nothing keeps the three references consistent with one
                ' another. Observacoes is TEXT.
                Case "M_EquipaPedagogicaSinteses"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EquipaPedagogicaSinteses INT IDENTITY PRIMARY KEY, FK_Matricula INT NULL, FK_Turma INT NULL, FK_Aluno INT NULL, Observacoes Text NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Each row carries three references, matched by column name to
                ' M_EquipaPedagogicaSinteses, D_AvaliacaoQualitativa and
                ' D_TipoAvaliacaoQualitativa. There is no unique constraint, so the same
                ' combination can be stored more than once.
                Case "M_EquipaPedagogicaSintesesAvaliacao"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EquipaPedagogicaSintesesAvaliacao INT IDENTITY PRIMARY KEY, FK_EquipaPedagogicaSinteses INT NULL, FK_AvaliacaoQualitativa INT NULL, FK_TipoAvaliacaoQualitativa INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Hora is VARCHAR(10), kept apart from the DATETIME Data column, so the database
                ' does not combine the two into one point in time. FK_Presidente and FK_Secretario
                ' are separate INT references with no check between them.
                Case "M_EquipaPedagogicaActas"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EquipaPedagogicaActas INT IDENTITY PRIMARY KEY, FK_Turma INT NULL, Data DATETIME NULL, Hora VARCHAR(10) NULL, FK_Presidente INT NULL, FK_Secretario INT NULL, Acta Text NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Several rows can share one FK_EquipaPedagogicaActas, each with an OrdemTrabalhos
                ' text of up to 255 characters. There is no ordering column, so the identity key
                ' is the only value that records insertion order.
                Case "M_EquipaPedagogicaActasOrdemTrabalhos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EquipaPedagogicaActasOrdemTrabalhos INT IDENTITY PRIMARY KEY, FK_EquipaPedagogicaActas INT NULL, OrdemTrabalhos VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Disciplina and Professor are free text here, not keys. Changing a name elsewhere
                ' leaves these rows as they were written.
                Case "M_EquipaPedagogicaActasOutrosElementos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EquipaPedagogicaActasOutrosElementos INT IDENTITY PRIMARY KEY, FK_EquipaPedagogicaActas INT NULL, Disciplina VARCHAR(255) NULL, Professor VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' A set of clauses is kept per course and school. Clausula and TituloClausula are
                ' short text and Contrato is TEXT. The same clause shape appears again in
                ' D_ProtocoloEmpresa, M_ContratoAlunoEmpresa and the regulation tables further
                ' down.
                Case "C_CursoContratoFormacao"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_CursoContratoFormacao INT IDENTITY PRIMARY KEY, FK_Curso INT NULL, FK_Escola INT NULL, Clausula VARCHAR(255) NULL, TituloClausula VARCHAR(255) NULL, Contrato TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The key is PK_Empresa, singular. CAE here is a plain INT rather than an FK_
                ' column. NIF is an INT, as in D_Escola, with the same upper limit of
                ' 2,147,483,647.
                Case "D_Empresas"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Empresa INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, DesignacaoSocial VARCHAR(255) NULL, NIF INT NULL, Morada VARCHAR(255) NULL, FK_CodigoPostal INT NULL, Telefone VARCHAR(50) NULL, EMail VARCHAR(255) NULL, NaturezaJuridica VARCHAR(255) NULL, ActividadePrincipal VARCHAR(255) NULL, CAE INT NULL, Observacoes TEXT NULL, RepresentanteEmpresa VARCHAR(255) NULL, CargoRepresentante VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Each row points at D_Empresas through FK_Empresa, matched by name to that
                ' table's PK_Empresa key.
                Case "D_MonitorEmpresa"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MonitorEmpresa INT IDENTITY PRIMARY KEY, FK_Empresa INT NULL, Nome VARCHAR(255) NULL, NomeReduzido VARCHAR(255) NULL, Cargo VARCHAR(255) NULL, Telefone VARCHAR(50) NULL, EMail VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The clauses here are grouped by FK_Empresa and AnoLectivo, so each company can
                ' keep a different set of clauses for each year.
                Case "D_ProtocoloEmpresa"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProtocoloEmpresa INT IDENTITY PRIMARY KEY, FK_Empresa INT NULL, AnoLectivo INT NULL, Clausula VARCHAR(255) NULL, TituloClausula VARCHAR(255) NULL, Contrato TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FK_MatriculaAlunoFCT in M_ContratoAlunoEmpresa, M_SumarioOrientadorAluno,
                ' M_MatriculaAlunoAssiduidadeFCT and DossierFCT_AlunoProfissional matches this
                ' table's key by name. This table is the common parent of all four.
                Case "M_MatriculaAlunoFCT"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MatriculaAlunoFCT INT IDENTITY PRIMARY KEY, FK_Turma INT NULL, FK_Aluno INT NULL, FK_Empresa INT NULL, FK_Monitor INT NULL, FK_ProfessorOrientador INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table uses the same clause shape as C_CursoContratoFormacao, but its
                ' clauses hang from one M_MatriculaAlunoFCT row instead of a course.
                Case "M_ContratoAlunoEmpresa"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ContratoAlunoEmpresa INT IDENTITY PRIMARY KEY, FK_MatriculaAlunoFCT INT NULL, Clausula VARCHAR(255) NULL, TituloClausula VARCHAR(255) NULL, Contrato TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Sumario is TEXT, kept per FK_MatriculaAlunoFCT and DataSumario. Nothing stops
                ' two rows from sharing the same date.
                Case "M_SumarioOrientadorAluno"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_SumarioOrientadorAluno INT IDENTITY PRIMARY KEY, FK_MatriculaAlunoFCT INT NULL, DataSumario DATETIME NULL, Sumario TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The missing space after the comma in "PRIMARY KEY,AnoLectivo" is harmless,
                ' because SQL splits the column list on commas. Nota is FLOAT, so fractional marks
                ' are kept.
                Case "M_ProvaRecuperacao"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProvaRecuperacao INT IDENTITY PRIMARY KEY,AnoLectivo INT NULL, FK_LinhaMatriculaModulo INT NULL, FK_Aluno INT NULL, FK_Turma INT NULL, FK_Disciplina INT NULL, FK_Modulo INT NULL, Nota FLOAT NULL, DataNota DATETIME NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The one seeded row gives school 1 a fixed version string. Nothing in this method
                ' updates that row afterwards.
                Case "D_Versao"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Versao INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Versao VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    ' Both dates are written day first with two-digit day and month and a
                    ' four-digit year. CONVERT style 105 parses exactly that layout, so the text
                    ' is read the same whatever the server's language setting. Only the day is
                    ' kept and the time of day is dropped. The row points at school 1.
                    Sql = "INSERT INTO " & NomeTabela & " (FK_Escola, Versao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (1, '2008.1', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "',105), 'MIRETEC', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "',105), 'MIRETEC' )"
                    ' CreatedOn and ModifiedOn come from two separate readings of the clock. They
                    ' hold the same day unless the call happens to cross midnight between them.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "RM_Perfil"
                    ' RM_Perfil holds only the profile name and has no audit columns.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Perfil INT IDENTITY PRIMARY KEY, Designacao VARCHAR(100) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' Insert order sets the identity values. 'Administrador' is inserted first, so
                    ' on an empty table it gets key 1, and the RM_UtilizadorEmPerfil seed depends
                    ' on that key.
                    Sql = "INSERT INTO " & NomeTabela & " (Designacao) VALUES ('Administrador')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Designacao) VALUES ('Professor')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Designacao) VALUES ('Serviços Administrativos')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)
                    Sql = "INSERT INTO " & NomeTabela & " (Designacao) VALUES ('Executivo')"
                    ' On an empty table the four profiles get keys 1 to 4 in insert order:
                    ' Administrador 1, Professor 2, Serviços Administrativos 3 and Executivo 4.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)


                ' The school column here is named Escola, not FK_Escola as in most other tables,
                ' so queries must use this exact name.
                Case "RM_Utilizador"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Utilizador INT IDENTITY PRIMARY KEY, FK_Professor INT NULL, NomeUtilizador VARCHAR(255) NULL, Login VARCHAR(100) NULL, Password VARCHAR(50) NULL, Email VARCHAR(100) NULL, Escola INT NULL)"
                    ' Login has no unique constraint, so the schema itself allows two accounts
                    ' with the same Login.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' On an empty table this account gets PK_Utilizador 1, the value the
                    ' RM_UtilizadorEmPerfil seed links to profile 1. FK_Professor is written as 0
                    ' rather than NULL, and Escola points at school 1.
                    Sql = "INSERT INTO " & NomeTabela & " (FK_Professor, NomeUtilizador, Login, Password, Email, Escola) VALUES (0, 'Administrador', 'admin', 'admin', '', 1)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Each row pairs one user with one profile, so a user can hold several profiles
                ' through several rows. No constraint rejects a duplicate pair.
                Case "RM_UtilizadorEmPerfil"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_UtilizadorEmPerfil INT IDENTITY PRIMARY KEY, FK_Utilizador INT NULL, FK_Perfil INT NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' This link row hard-codes user 1 and profile 1. It matches the default admin
                    ' account and the 'Administrador' profile only when RM_Perfil and
                    ' RM_Utilizador were both created empty by this method, so each seed row got
                    ' identity value 1. An IDENTITY with no arguments starts at 1 and steps by 1.
                    Sql = "INSERT INTO " & NomeTabela & " (FK_Utilizador, FK_Perfil) VALUES (1, 1)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' TipoSumario is text of up to 50 characters, not a reference to D_TipoSumario.
                ' The two are not linked by the schema.
                Case "P_SumarioDTurmaDCurso"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_SumarioDTurmaDCurso INT IDENTITY PRIMARY KEY, FK_Professor INT NULL, TipoSumario VARCHAR(50) NULL, AnoLectivo INT NULL, DataSumario DATETIME NULL, Sumario TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The key is named PK_TipoContratoME, while the table name ends in MEMISI. The
                ' table has no audit columns.
                Case "D_TipoContratoMEMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_TipoContratoME INT IDENTITY PRIMARY KEY, CodME INT NULL, Descricao VARCHAR(255) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' Six contract types are seeded with CodME 1 to 6, one statement per row.
                    ' CodME is kept apart from the identity key PK_TipoContratoME.
                    Sql = "INSERT INTO " & NomeTabela & " (CodME, Descricao) VALUES (1, 'Associação')"
                    ' On an empty table each of these rows receives an identity key equal to its
                    ' CodME, 1 to 6, because both sequences start at 1 and advance together.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    Sql = "INSERT INTO " & NomeTabela & " (CodME, Descricao) VALUES (2, 'Patrocínio')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    Sql = "INSERT INTO " & NomeTabela & " (CodME, Descricao) VALUES (3, 'Simples')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    Sql = "INSERT INTO " & NomeTabela & " (CodME, Descricao) VALUES (4, 'Desenvolvimento')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    Sql = "INSERT INTO " & NomeTabela & " (CodME, Descricao) VALUES (5, 'Cooperação')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    Sql = "INSERT INTO " & NomeTabela & " (CodME, Descricao) VALUES (6, 'Não Abrangido')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)


                ' FK_MatriculaAlunoPAP in M_MatriculaAlunoPAPJuri, M_MatriculaAlunoPAPJuriActa and
                ' DossierPAP_AlunoProfissional matches this table's key by name. Projecto is text
                ' of up to 255 characters.
                Case "M_MatriculaAlunoPAP"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MatriculaAlunoPAP INT IDENTITY PRIMARY KEY, FK_Turma INT NULL, FK_Aluno INT NULL, FK_ProfessorOrientador INT NULL, Projecto VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Each NomeJuri is a separate row of free text. A member's name is stored once per
                ' row it appears in, not as a key.
                Case "M_MatriculaAlunoPAPJuri"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MatriculaAlunoPAPJuri INT IDENTITY PRIMARY KEY, FK_MatriculaAlunoPAP INT NULL, NomeJuri VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "D_DisciplinasMISI"
                    ' The first piece ends with a space and the next pieces start with a comma.
                    ' Any column moved across the boundary must keep exactly one comma between
                    ' definitions.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_DisciplinasMISI INT IDENTITY PRIMARY KEY, CodDisc INT NULL, Disciplina VARCHAR(255) NULL, TemParametro VARCHAR(50) NULL, Observacoes VARCHAR(255) NULL, PreEscolar VARCHAR(10) NULL, BasReg1C VARCHAR(10) NULL, BasReg2C VARCHAR(10) NULL, BasReg3C VARCHAR(10) NULL, BasRec1C VARCHAR(10) NULL, BasRec2C VARCHAR(10) NULL, BasRec3C VARCHAR(10) NULL "
                    Sql = Sql & ", Sec_Regular_CursosGeral VARCHAR(10) NULL, Sec_Regular_CursosCH VARCHAR(10) NULL, Sec_Regular_CursosTecnologicos VARCHAR(10) NULL, Sec_Regular_Artistico VARCHAR(10) NULL, Sec_PlanosProprios VARCHAR(10) NULL, Sec_Profissional VARCHAR(10) NULL, Sec_Recorrente_CursosCH VARCHAR(10) NULL, Sec_Recorrente_CursosTecnologicos VARCHAR(10) NULL, Sec_Recorrente_Artistico VARCHAR(10) NULL, CEF VARCHAR(10) NULL "
                    Sql = Sql & ", EFA VARCHAR(10) NULL, Artistico_Musica VARCHAR(10) NULL, Artistico_Danca VARCHAR(10) NULL, CET VARCHAR(10) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ' The flag columns between CodDisc and CET are VARCHAR(10) text rather than
                    ' BIT, so each can hold any short marker. CodDisc is an INT code kept apart
                    ' from the identity key.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' The subject list is filled only once, right after the table is created.
                    Actualizacoes_Scripts_Disciplinas.ColocaDisciplinasNaTabela(NomeProvider)

                ' CodigoMISI is an INT kept apart from the identity key. M_MatriculaTransferida
                ' refers to this table through FK_TipologiaEscolaMISI.
                Case "D_TipologiaEscolaMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_TipologiaEscolaMISI INT IDENTITY PRIMARY KEY, CodigoMISI INT NULL, Descricao VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' This fill depends on the CREATE above and runs only when this call created
                    ' the table.
                    Actualizacoes_MISI.PreencheTabelaTipologiaEcola(NomeProvider)

                ' CodigoEscola and NomeEscola are free text, so the school they name does not have
                ' to exist as a D_Escola row.
                Case "M_MatriculaTransferida"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MatriculaTransferida INT IDENTITY PRIMARY KEY, FK_Matricula INT NULL, FK_TipologiaEscolaMISI INT NULL, CodigoEscola VARCHAR(255) NULL, NomeEscola VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table and M_EstatutoAlunoProvasRecuperacao share their first five data
                ' columns. The second adds two INT counters.
                Case "M_EstatutoAlunoMedidasCorrectivas"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EstatutoAlunoMedidasCorrectivas INT IDENTITY PRIMARY KEY, FK_Matricula INT NULL, FK_MatrizCurricular INT NULL, Data DATETIME NULL, Modalidade VARCHAR(255) NULL, Avaliacao VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FaltasJustificadasRecupera and FaltasInJustificadasRecupera are plain INT
                ' columns. Nothing stops negative values or keeps them in step with any other
                ' count.
                Case "M_EstatutoAlunoProvasRecuperacao"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EstatutoAlunoProvasRecuperacao INT IDENTITY PRIMARY KEY, FK_Matricula INT NULL, FK_MatrizCurricular INT NULL, Data DATETIME NULL, Modalidade VARCHAR(255) NULL, Avaliacao VARCHAR(255) NULL, FaltasJustificadasRecupera INT NULL, FaltasInJustificadasRecupera INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' TipoEntidade and LotacaoTurmas are INT columns. The three authorisation dates
                ' are stored separately, each next to its own text reference.
                Case "D_EscolaCaracterizacaoMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EscolaCaracterizacaoMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, TipoEntidade INT NULL, DesignacaoEntidade VARCHAR(255) NULL, DataAutProvisoria DATETIME NULL, Alvara VARCHAR(50) NULL, DataEmissaoAlvara DATETIME NULL, AutorDefinitiva VARCHAR(50) NULL, DataEmissaoDefenitiva DATETIME NULL, LotacaoTurmas INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)


                ' Contrato is an INT in this table, while C_CursoContratoFormacao uses Contrato
                ' for a TEXT column. The same column name holds different types in different
                ' tables.
                Case "D_EscolaContratoMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EscolaContratoMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Contrato INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Each row pairs an Autonomia text with a NivelEnsino INT and a date, so one
                ' school can have several rows, one for each level.
                Case "D_EscolaAutonomiaMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EscolaAutonomiaMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Autonomia VARCHAR(50) NULL, NivelEnsino INT NULL, DataAutonomia DATETIME NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table has the same shape as D_EscolaAutonomiaMISI, with Paralelismo and
                ' DataParalelismo in place of the autonomy columns.
                Case "D_EscolaParalelismoMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EscolaParalelismoMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Paralelismo VARCHAR(50) NULL, NivelEnsino INT NULL, DataParalelismo DATETIME NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)


                ' SQL accepts "VARCHAR (255)" with a space before the parenthesis, so this column
                ' is defined like any VARCHAR(255).
                Case "D_EscolaEntidadeElementosMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EscolaEntidadeElementosMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, DesignacaoElemento VARCHAR (255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' AnoLectivoInteiro and AnoLetivoTexto are spelled differently (Lectivo and
                ' Letivo), so each must be referenced exactly as written. EnvioComSucesso is a
                ' BIT, which can also be NULL.
                Case "D_ExportacaoMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ExportacaoMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, AnoLectivoInteiro INT NULL, AnoLetivoTexto VARCHAR (50) NULL, AnoEconomico INT NULL, Momento INT NULL, NomeResponsavel VARCHAR(255) NULL, EmailResponsavel VARCHAR(255) NULL, TelefoneResponsavel VARCHAR(50) NULL, FaxResponsavel VARCHAR(50) NULL, EnvioComSucesso BIT NULL, CaminhoGravouFicheiro VARCHAR(255) NULL, RelatorioEnvio VARCHAR(255) NULL, DataEnvio DATETIME NULL, VersaoSoftware VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Area, CapacidadeAcolhimento and MediaUtentes are INT, so fractional values are
                ' dropped or rejected. Funcionamento is short text.
                Case "D_CentroRecursosEducativosMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_CentroRecursoEducativoMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Tipo INT NULL, Designacao VARCHAR (255) NULL, Area INT NULL, CapacidadeAcolhimento INT NULL, MediaUtentes INT NULL, Funcionamento VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Duracao is an INT. DataInicio and DataFim are separate nullable dates, and
                ' nothing checks that the start comes before the end.
                Case "D_AccoesFormacaoMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_AccaoFormacaoMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Tipo VARCHAR(50) NULL, DataInicio DATETIME NULL, DataFim DATETIME NULL, Designacao VARCHAR (255) NULL, Entidade VARCHAR(255) NULL, Duracao INT NULL, Objectivos VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table has the same date pair and descriptive text columns as
                ' D_AccoesFormacaoMISI, without Tipo, Entidade or Duracao.
                Case "D_ActividadesCurricularesMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ActividadeCurricularMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, DataInicio DATETIME NULL, DataFim DATETIME NULL, Designacao VARCHAR (255) NULL, Objectivos VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Most columns here are FLOAT, a binary floating-point type. A decimal fraction
                ' such as 0.1 is stored approximately, so a sum of many values can differ slightly
                ' from exact decimal arithmetic. CantinaPropria is the only BIT column.
                Case "D_MapaApuramentoMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MapaApuramentoMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, AnoCivil INT NULL, VencimentosAnual FLOAT NULL, VencimentosMes FLOAT NULL, SubRefeicaoAnual FLOAT NULL, SubRefeicaoMes FLOAT NULL, SegurancaSocial FLOAT NULL, CGASetDez FLOAT NULL, CGAJanAgo FLOAT NULL, Seguros FLOAT NULL, DespesasFunc FLOAT NULL, VencPsicologo FLOAT NULL, SegSocialPsicologo FLOAT NULL, SeguroPsicologo FLOAT NULL, CantinaPropria BIT NULL, VencCantina FLOAT NULL, SegSocialCantina FLOAT NULL, SeguroCantina FLOAT NULL, PrecoRefeicao FLOAT NULL, NumeroAlunos INT NULL, ValorGlobal FLOAT NULL, ValorContrato FLOAT NULL, ValorPago FLOAT NULL, ValorAditamento FLOAT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)


                Case "D_CursosCEF_EFA_Prof_MEMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_CursoCEF_EFA_Prof_MEMISI INT IDENTITY PRIMARY KEY, CodigoMISI INT NULL, Descricao VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' VersaoWeb is passed on only to this seeding helper. Everywhere else in the
                    ' method it only chooses how errors are reported.
                    Actualizacoes_MISI.PreencheTabelaCursosCEF_EFA_Prof(NomeProvider, VersaoWeb)

                    ' This adds column Cod_ME to C_Curso through the provider named
                    ' "SubSonicProvider", not through NomeProvider. Because it sits in this
                    ' branch, it runs only when D_CursosCEF_EFA_Prof_MEMISI is being created.
                    CriaCampo("Cod_ME", "C_Curso", "INT NULL", "SubSonicProvider")


                ' There are three INT counters per school and AnoLectivo. No unique constraint
                ' stops two rows for the same pair.
                Case "D_TotalTurmasMISI"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_TotalTurmasMISI INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, AnoLectivo INT NULL, EnsinoBasico INT NULL, EnsinoSecundario INT NULL, EnsinoRecorrente INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FK_MotivoDisciplinar and FK_PenaDisciplinar match the key names of
                ' D_MotivoDisciplinar and D_PenaDisciplinar. Both of those tables are created here
                ' with no seed rows, so the references have nothing to point at until rows are
                ' added elsewhere.
                Case "M_RegistoDisciplinar"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_RegistoDisciplinar INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, FK_Aluno INT NULL, FK_Turma INT NULL, FK_Matricula INT NULL, DataOcorrencia DATETIME NULL, FK_MotivoDisciplinar INT NULL, NumProcessoDisciplinar VARCHAR(255) NULL, FK_PenaDisciplinar INT NULL, DataPena DATETIME NULL, Observacoes TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Codigo is text kept apart from the identity key, and FK_Escola lets each school
                ' keep its own list.
                Case "D_MotivoDisciplinar"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MotivoDisciplinar INT IDENTITY PRIMARY KEY, Codigo VARCHAR(50) NULL, Descricao VARCHAR(255) NULL, FK_Escola INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)


                ' This table has exactly the same shape as D_MotivoDisciplinar, so rows for both
                ' lists are stored the same way.
                Case "D_PenaDisciplinar"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_PenaDisciplinar INT IDENTITY PRIMARY KEY, Codigo VARCHAR(50) NULL, Descricao VARCHAR(255) NULL, FK_Escola INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)


                ' The columns match D_Versao, but unlike that table this one receives no seed row
                ' when it is created.
                Case "D_VersaoWeb"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_VersaoWeb INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Versao VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Documento is an IMAGE column, which in SQL Server holds up to 2,147,483,647
                ' bytes of binary data. Descricao allows 500 characters.
                Case "DocumentosSumariosProfissional"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_DocumentoSumarioProfissional INT IDENTITY PRIMARY KEY, FK_Sumario INT NULL, NomeFicheiro VARCHAR(255) NULL, Descricao VARCHAR(500) NULL, Documento IMAGE NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The four logos sit in separate IMAGE columns of one row. LogotipoEscolaDireita
                ' is a BIT, so it holds 0, 1 or NULL.
                Case "LogotiposRelatoriosProfissional"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_LogotipoRelatorioProfissional INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, LogotipoEscola IMAGE NULL, LogotipoMinisterio IMAGE NULL, LogotipoMinisterioTrabalho IMAGE NULL, LogotipoFundoSocialEuropeu IMAGE NULL, LogotipoEscolaDireita BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Perfis is text of up to 50 characters, not a reference to RM_Perfil. Login here
                ' allows 255 characters, while RM_Utilizador allows 100.
                Case "RM_UtilizadoresApagados"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_UtilizadorApagado INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, FK_Utilizador INT NULL, FK_Professor INT NULL, Perfis VARCHAR(50) NULL, NomeUtilizador VARCHAR(255) NULL, Login VARCHAR(255) NULL, Password VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Licenca is TEXT, one value per FK_Escola row. D_LicencaWeb, created further
                ' down, has exactly the same columns.
                Case "D_Licenca"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Licenca INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Licenca TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' There is one clause per row, with Clausula and Titulo as short text and
                ' Descricao as TEXT, grouped by school.
                Case "D_RegulamentoFCT"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_RegulamentoFCT INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Clausula VARCHAR(255) NULL, Titulo VARCHAR(255) NULL, Descricao TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The columns match D_RegulamentoFCT, so both regulation lists are kept the same
                ' way.
                Case "D_RegulamentoPAP"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_RegulamentoPAP INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Clausula VARCHAR(255) NULL, Titulo VARCHAR(255) NULL, Descricao TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table matches M_EquipaPedagogicaActas but points at a course through
                ' FK_Curso instead of FK_Turma. It adds ActaBloqueada as a BIT. The key is the
                ' singular PK_ActaDireccaoCurso.
                Case "M_ActasDireccaoCurso"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ActaDireccaoCurso INT IDENTITY PRIMARY KEY, FK_Curso INT NULL, Data DATETIME NULL, Hora VARCHAR(10) NULL, FK_Presidente INT NULL, FK_Secretario INT NULL, Acta Text NULL, ActaBloqueada BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Rows point at M_ActasDireccaoCurso through FK_ActaDireccaoCurso, which matches
                ' its singular key name.
                Case "M_ActasDireccaoCursoOrdemTrabalhos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ActaDireccaoCursoOrdemTrabalhos INT IDENTITY PRIMARY KEY, FK_ActaDireccaoCurso INT NULL, OrdemTrabalhos VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Disciplina and Professor are free text here, as in
                ' M_EquipaPedagogicaActasOutrosElementos.
                Case "M_ActasDireccaoCursoOutrosElementos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ActaDireccaoCursoOutrosElementos INT IDENTITY PRIMARY KEY, FK_ActaDireccaoCurso INT NULL, Disciplina VARCHAR(255) NULL, Professor VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Each protocol row carries an FK_Empresa and a text of up to 255 characters.
                Case "D_Protocolos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Protocolo INT IDENTITY PRIMARY KEY, FK_Empresa INT NULL, Protocolo VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' The default protocol rows are added only when D_Protocolos is new.
                    Actualizacoes_Funcoes2.CriaProtocolos(NomeProvider)

                ' Horas is FLOAT per Data row. Nothing stops two rows from sharing one date for
                ' the same FK_MatriculaAlunoFCT.
                Case "M_MatriculaAlunoAssiduidadeFCT"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MatriculaAlunoAssiduidadeFCT INT IDENTITY PRIMARY KEY, FK_MatriculaAlunoFCT INT NULL, Data DATETIME NULL, Horas FLOAT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Three tables are linked by column name: H_Horario points here through
                ' FK_HorarioTurma, and H_HorarioDisciplina points at H_Horario through FK_Horario.
                ' NumeroHorario is a plain INT.
                Case "H_HorarioTurma"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_HorarioTurma INT IDENTITY PRIMARY KEY, NumeroHorario INT NULL, Inicio DATETIME NULL, Termo DATETIME NULL, FK_Turma INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' DiaSemana and FK_Tempo are plain INT columns, so the schema puts no range on the
                ' day value.
                Case "H_Horario"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Horario INT IDENTITY PRIMARY KEY, FK_HorarioTurma INT NULL, FK_Tempo INT NULL, DiaSemana INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FK_Sala matches the key name of H_Sala. Activa is a BIT that may also be NULL.
                Case "H_HorarioDisciplina"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_HorarioDisciplina INT IDENTITY PRIMARY KEY, FK_Horario INT NULL, FK_MatrizCurricular INT NULL, Activa BIT NULL, FK_Sala INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' H_Sala has no school column, unlike most other lookup tables here.
                Case "H_Sala"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Sala INT IDENTITY PRIMARY KEY, Sala VARCHAR(100) NULL, Abreviatura VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' CargaHoraria is FLOAT, stored per teacher, class, subject and FK_OfertaTurno. No
                ' unique constraint stops the same combination from being stored twice.
                Case "P_ProfessorCargaHoraria"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProfessorCargaHoraria INT IDENTITY PRIMARY KEY, FK_Professor INT NULL, FK_Turma INT NULL, FK_Disciplina INT NULL, FK_OfertaTurno INT NULL, CargaHoraria FLOAT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The columns record a removed entry through its own FK_ references and its date.
                ' TipoPrograma is free text of up to 255 characters.
                Case "D_ApagouFaltaAluno"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ApagouFaltaAluno INT IDENTITY PRIMARY KEY, FK_LinhaMatriculaFalta INT NULL, FK_TempoTipoFalta INT NULL, FK_TipoFalta INT NULL, Tempo INT NULL, FK_LinhaMatricula INT NULL, DataFalta DATETIME NULL, TipoPrograma VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' AnoLectivo is VARCHAR(50) here, while many other tables store AnoLectivo as INT.
                ' The integer Ano column sits beside it. Activo is a BIT.
                Case "D_EpocasRecuperacao"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EpocaRecuperacao INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Ano INT NULL, AnoLectivo VARCHAR(50) NULL, NomeEpoca VARCHAR(255) NULL, Activo BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' The recovery-period rows are created only with the table, so later runs do
                    ' not duplicate them.
                    Actualizacoes_Funcoes2.CriaRegistosEpocaRecuperacao(NomeProvider)

                ' HoraProva is text kept apart from the DATETIME DataProva. FK_EpocaRecuperacao
                ' matches the singular key name of D_EpocasRecuperacao.
                Case "D_CalendarioEpocaRecuperacao"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_CalendarioEpocaRecuperacao INT IDENTITY PRIMARY KEY, FK_EpocaRecuperacao INT NULL, FK_Disciplina INT NULL, FK_Modulo INT NULL, DataProva DATETIME NULL, HoraProva VARCHAR(50) NULL, FK_Professor INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' CodigoENES is text of up to 50 characters, tied to a course through FK_Curso.
                Case "D_CursosENES"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_CursoENES INT IDENTITY PRIMARY KEY, FK_Curso INT NULL, CodigoENES VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' The ENES course rows are seeded only at creation time.
                    Actualizacoes_MISI.ColocaRegistosCursosENES(NomeProvider)

                ' The columns are the same as in D_Licenca: one TEXT value per FK_Escola row.
                Case "D_LicencaWeb"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_LicencaWeb INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, Licenca TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Acta is TEXT, one row per FK_MatriculaAlunoPAP. No unique constraint stops a
                ' second row for the same value.
                Case "M_MatriculaAlunoPAPJuriActa"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MatriculaAlunoPAPJuriActa INT IDENTITY PRIMARY KEY, FK_MatriculaAlunoPAP INT NULL, Acta TEXT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The file bytes are stored in the IMAGE column Documento, and NomeFicheiro keeps
                ' the file name beside them. Assunto allows 500 characters.
                Case "DocumentosAlunos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_DocumentoAluno INT IDENTITY PRIMARY KEY, FK_Aluno INT NULL, DataDocumento DATETIME NULL, Entidade VARCHAR(255) NULL, Assunto VARCHAR(500) NULL, Documento IMAGE NULL, NomeFicheiro VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' IPParte_IV_Inicio and IPParte_IV_Fim are INT columns. The schema itself would
                ' accept values outside 0 to 255, or a start greater than the end.
                Case "D_GamaIPs"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_GamaIP INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, IPParte_I_II_III VARCHAR(50) NULL, IPParte_IV_Inicio INT NULL, IPParte_IV_Fim INT NULL, IPFixo BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' The address range is split into two parts. The first three octets are stored
                    ' as text, and the fourth is a numeric range from IPParte_IV_Inicio to
                    ' IPParte_IV_Fim. Here 0 to 255 covers every value of the last octet. IPFixo
                    ' is set to 1, and the row belongs to school 1.
                    Sql = "INSERT INTO D_GamaIPs (FK_Escola, IPParte_I_II_III, IPParte_IV_Inicio, IPParte_IV_Fim, IPFixo, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (1, '127.0.0', 0, 255, 1, CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR-MIRETEC', CONVERT(DATETIME,'" & DateTime.Now.ToString("dd-MM-yyyy") & "',105), 'INOVAR-MIRETEC')"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "H_HorarioDatas"
                    ' These four columns are NOT NULL with DEFAULT 0, so an insert that leaves
                    ' them out stores 0 rather than NULL. Code reading this table meets 0, not
                    ' NULL, when no value was given.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_HorarioDatas INT IDENTITY PRIMARY KEY, Data DATETIME NULL, TempoLectivo INT NOT NULL DEFAULT 0, FK_OfertaTurno INT NOT NULL DEFAULT 0, FK_Sala INT NOT NULL DEFAULT 0, FK_Turma INT NOT NULL DEFAULT 0, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' The copy runs right after the CREATE because it needs the new table to
                    ' exist. It runs only in the call that creates the table.
                    Actualizacoes_Funcoes3.CopiaHorariosParaNovaTabela(NomeProvider)

                ' DataSaida is nullable, so a row can be written when DataEntrada is known and
                ' completed later. EnderecoIP is text of up to 50 characters.
                Case "D_ControloAcessos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ControloAcesso INT IDENTITY PRIMARY KEY, FK_Utilizador INT NULL, TipoUtilizador VARCHAR(255) NULL, EnderecoIP VARCHAR(50) NULL, DataEntrada DATETIME NULL, DataSaida DATETIME NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Eleven columns appear twice, once with the suffix Inicial and once without, so
                ' one row holds both versions of every field. The description column is Descricao
                ' here, while P_ProfessorSumario names it DescricaoSumario.
                Case "P_ProfessorSumarioLog"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProfessorSumarioLog INT IDENTITY PRIMARY KEY, FK_Sumario INT NULL, FK_ProfessorInicial INT NULL, DataSumarioInicial DATETIME NULL, FK_TempoLectivoInicial INT NULL, FK_TurmaInicial INT NULL, FK_OfertaTurnoInicial INT NULL, FK_DisciplinaInicial INT NULL, NumeroSumarioInicial INT NULL, DescricaoInicial Text NULL, FK_DistribuicaoModuloInicial INT NULL, HoraInicioInicial VARCHAR(50) NULL, HoraFimInicial VARCHAR(50) NULL, FK_Professor INT NULL, DataSumario DATETIME NULL, FK_TempoLectivo INT NULL, FK_Turma INT NULL, FK_OfertaTurno INT NULL, FK_Disciplina INT NULL, NumeroSumario INT NULL, Descricao Text NULL, FK_DistribuicaoModulo INT NULL, HoraInicio VARCHAR(50) NULL, HoraFim VARCHAR(50) NULL, FK_Utilizador INT NULL, TipoUtilizador VARCHAR(255) NULL, EnderecoIP VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The columns match the unsuffixed half of P_ProfessorSumarioLog, together with
                ' the FK_Utilizador, TipoUtilizador and EnderecoIP columns.
                Case "P_ProfessorSumarioApagado"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProfessorSumarioApagado INT IDENTITY PRIMARY KEY, FK_Sumario INT NULL, FK_Professor INT NULL, DataSumario DATETIME NULL, FK_TempoLectivo INT NULL, FK_Turma INT NULL, FK_OfertaTurno INT NULL, FK_Disciplina INT NULL, NumeroSumario INT NULL, Descricao Text NULL, FK_DistribuicaoModulo INT NULL, HoraInicio VARCHAR(50) NULL, HoraFim VARCHAR(50) NULL, FK_Utilizador INT NULL, TipoUtilizador VARCHAR(255) NULL, EnderecoIP VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' NIFProfessor is an INT here, while P_NotificacaoProfessor stores NIFProfessor as
                ' VARCHAR(100). The same name therefore holds different types in different tables.
                Case "E_EmailEnviado"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EmailEnviado INT IDENTITY PRIMARY KEY, Programa VARCHAR(50) NULL, FK_Turma INT NULL, FK_Professor INT NULL, NIFProfessor INT NULL, DataEnvio DATETIME NULL, EmailDe VARCHAR(255) NULL, EmailPara VARCHAR(255) NULL, Assunto VARCHAR(255) NULL, TextoEmail TEXT NULL, NomeDestinatario VARCHAR(255) NULL, EnvioComSucesso BIT NULL, FK_Utilizador INT NULL, TipoUtilizador VARCHAR(255) NULL, EnderecoIP VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table repeats the columns of E_EmailEnviado. It adds FK_EmailEnviado, an
                ' Anexos text column, and three Apagou columns after the original FK_Utilizador,
                ' TipoUtilizador and EnderecoIP.
                Case "E_EmailApagado"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EmailApagado INT IDENTITY PRIMARY KEY, FK_EmailEnviado INT NULL, Programa VARCHAR(50) NULL, FK_Turma INT NULL, FK_Professor INT NULL, NIFProfessor INT NULL, DataEnvio DATETIME NULL, EmailDe VARCHAR(255) NULL, EmailPara VARCHAR(255) NULL, Assunto VARCHAR(255) NULL, TextoEmail TEXT NULL, NomeDestinatario VARCHAR(255) NULL, EnvioComSucesso BIT NULL, Anexos VARCHAR(255) NULL, FK_Utilizador INT NULL, TipoUtilizador VARCHAR(255) NULL, EnderecoIP VARCHAR(50) NULL, FK_UtilizadorApagou INT NULL, TipoUtilizadorApagou VARCHAR(255) NULL, EnderecoIPApagou VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Each attachment is a separate row with its bytes in the IMAGE column
                ' FicheiroAnexo, tied to E_EmailEnviado through FK_EmailEnviado.
                Case "EmailEnviadoAnexos"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EmailEnviadoAnexo INT IDENTITY PRIMARY KEY, FK_EmailEnviado INT NULL, NomeAnexo VARCHAR(255) NULL, FicheiroAnexo IMAGE NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "P_NotificacaoProfessor"
                    ' VARCHAR(8000) is the largest fixed VARCHAR length in SQL Server, so Assunto
                    ' and Notificacao cannot hold more than 8000 bytes each.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_NotificacaoProfessor INT IDENTITY PRIMARY KEY, FK_ProfessorAlunos INT NULL, FK_ProfessorProfissional INT NULL, NIFProfessor VARCHAR(100) NULL, Data DATETIME NULL, Assunto VARCHAR(8000) NULL, Notificacao VARCHAR(8000) NULL, FK_ProfessorDestinatarioAlunos INT NULL, FK_ProfessorDestinatarioProfissional INT NULL, NIFProfessorDestinatario VARCHAR(100) NULL, Hora VARCHAR(50) NULL, Apagado BIT NULL, ApagadoDestinatario BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "P_NotificacaoApagadaProfessorLog"
                    ' This log table has only the Created audit columns and no Modified pair, so
                    ' its rows are written once and not updated.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_NotificacaoApagadaProfessorLog INT IDENTITY PRIMARY KEY, Utilizador VARCHAR(250) NULL, IP VARCHAR(100) NULL, FK_NotificacaoProfessor INT NULL, FK_ProfessorAlunos INT NULL, FK_ProfessorProfissional INT NULL, NIFProfessor VARCHAR(100) NULL, Data DATETIME NULL, Assunto VARCHAR(8000) NULL, Notificacao VARCHAR(8000) NULL, FK_ProfessorDestinatarioAlunos INT NULL, FK_ProfessorDestinatarioProfissional INT NULL, NIFProfessorDestinatario VARCHAR(100) NULL, Hora VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This table has the same attachment shape as EmailEnviadoAnexos, but it points at
                ' P_NotificacaoProfessor through FK_NotificacaoProfessor.
                Case "AnexosNotificacoesProfessores"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_AnexosNotificacoesProfessores INT IDENTITY PRIMARY KEY, FK_NotificacaoProfessor INT NULL, NomeAnexo VARCHAR(255) NULL, FicheiroAnexo IMAGE NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "D_InteracaoSIGELOG"
                    ' This log has no Created or Modified columns. DataInteracao, Utilizador and
                    ' EnderecoIP record when, by whom and from where instead.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_InteracaoSIGELOG INT IDENTITY PRIMARY KEY, FK_Turma INT NULL, AnoLectivo INT NULL, Tipo VARCHAR(255) NULL, DataInteracao DATETIME NULL, Utilizador VARCHAR(255) NULL, EnderecoIP VARCHAR(255) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Fase and Actividade are free text, and DataLimite is the only date. Rows are
                ' grouped by school and AnoLectivo.
                Case "D_CronogramaPAP"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_CronogramaPAP INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, AnoLectivo INT NULL, Fase VARCHAR(255) NULL, Actividade VARCHAR(255) NULL, DataLimite DATETIME NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "P_GrupoAulasConjuntas"
                    ' These two columns are NOT NULL with no default, so every insert into this
                    ' table must supply FK_OfertaTurnoProfessor and Grupo or the server rejects
                    ' it.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_GrupoAulasConjuntas INT IDENTITY PRIMARY KEY, FK_OfertaTurnoProfessor INT NOT NULL, Grupo INT NOT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "D_Profissao_MISI_Apagada"
                    ' Unlike most tables here, this one has no audit columns.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ProfissaoMISIApagada INT IDENTITY PRIMARY KEY, FK_ProfissaoMISI INT NULL, FK_ProfissaoMISIValido INT NULL, CodProf VARCHAR(50) NULL, Profissao VARCHAR(255) NULL, Classe_id VARCHAR(50) NULL, IDWingaN INT NULL, IDWingaT VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' This helper runs only in the call that creates D_Profissao_MISI_Apagada,
                    ' right after the CREATE.
                    Actualizacoes_MISI.RectificaProfissoesDuplicadas(NomeProvider)

                ' Three numbered slots exist for Turma and for Matricula, each in an Antiga and a
                ' Nova form, which makes 3 × 2 × 2 = 12 FK columns. TipoLOG is free text.
                Case "D_MatriculasRecuperadasLOG"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MatriculaRecuperadaLOG INT IDENTITY PRIMARY KEY, FK_Aluno INT NULL, TipoLOG VARCHAR(255) NULL, FK_Turma1Antiga INT NULL, FK_Turma2Antiga INT NULL, FK_Turma3Antiga INT NULL, FK_Turma1Nova INT NULL, FK_Turma2Nova INT NULL, FK_Turma3Nova INT NULL, FK_Matricula1Antiga INT NULL, FK_Matricula2Antiga INT NULL, FK_Matricula3Antiga INT NULL, FK_Matricula1Nova INT NULL, FK_Matricula2Nova INT NULL, FK_Matricula3Nova INT NULL, EnderecoIP VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "D_MatriculasRecuperadasLinhaMatricLOG"
                    ' The first piece ends with a comma and a space, and the continuation starts
                    ' straight with the next column.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_MatriculaRecuperadaLinhaMatricLOG INT IDENTITY PRIMARY KEY, FK_MatriculaRecuperadaLOG INT NULL, FK_MatrizCurricular INT NULL, Disciplina VARCHAR(255) NULL, FK_LinhaMatriculaAntiga INT NULL, FK_SituacaoAntiga INT NULL, DataSituacaoAntiga DATETIME NULL, ClassificacaoAntiga FLOAT NULL, FK_LinhaMatriculaNova INT NULL, FK_SituacaoNova INT NULL, DataSituacaoNova DATETIME NULL, ClassificacaoNova FLOAT NULL, FK_ModuloCurricular INT NULL, NomeModulo VARCHAR(255) NULL, "
                    Sql = Sql & "FK_LinhaMatriculaModuloAntiga INT NULL, NotaAntiga FLOAT NULL, DataNotaAntiga DATETIME NULL, FK_LinhaMatriculaModuloNova INT NULL, NotaNova FLOAT NULL, DataNotaNova DATETIME NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ' The joined text holds every column from the key to ModifiedBy in one CREATE,
                    ' so a missing comma at the join would make the whole statement fail.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' NomeRelatorio and NomeBarraImpressao are text, and MostrarRelatorio is a BIT.
                ' Rows are grouped by school.
                Case "D_ConfiguracaoImpressaoRelatorio"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_ConfiguracaoImpressaoRelatorio INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, NomeRelatorio VARCHAR(255) NULL, NomeBarraImpressao VARCHAR(255) NULL, MostrarRelatorio BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' EstadoFicha is free text of up to 100 characters. PropostoEm, AvaliadoEm,
                ' AceiteEm and TerminadoEm are four separate nullable dates, so nothing enforces
                ' their order.
                Case "A_FichaAlunoApoio"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_FichaAlunoApoio INT IDENTITY PRIMARY KEY, FK_Aluno INT NULL, FK_Disciplina INT NULL, FK_ProfessorApoio INT NULL, Grupo VARCHAR(150) NULL, AnoLectivo INT NULL, EstadoFicha VARCHAR(100) NULL, PropostoEm DATETIME NULL, AvaliadoEm DATETIME NULL, AceiteEm DATETIME NULL, JustifcacaoProfessor VARCHAR(255) NULL, JustifcacaoDirectorTurma VARCHAR(255) NULL, JustifcacaoExecutivo VARCHAR(255) NULL, TerminadoEm DATETIME NULL, AprovadoExecutivo BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Here the key is bracketed and declared NOT NULL explicitly. PRIMARY KEY already
                ' implies NOT NULL, so the result is the same as elsewhere. Tab characters between
                ' some columns count as ordinary whitespace in SQL.
                Case "A_SumarioApoioIndividual"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] ([PK_SumarioApoioIndividual] INT IDENTITY NOT NULL PRIMARY KEY, DataSumario DATETIME NULL, FK_TempoLectivo INT NULL,	NumeroSumario INT NULL,	DescricaoSumario TEXT NULL,	DataGravacao DATETIME NULL,	Grupo VARCHAR(20) NULL,	FK_Professor INT NULL, FK_Disciplina INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FK_SumarioApoio does not match the key name PK_SumarioApoioIndividual, so the
                ' link is not visible from the names alone.
                Case "A_SumarioFaltaApoioIndividual"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] ([PK_SumarioFaltaApoioIndividual] INT IDENTITY NOT NULL PRIMARY KEY, FK_Aluno INT NULL, FK_TipoFalta INT NULL, FK_Disciplina INT NULL, FK_TempoLectivo INT NULL, DataFalta DATETIME NULL, FK_SumarioApoio INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' CreatedBy is VARCHAR(100) here while ModifiedBy stays at 50.
                ' FK_SumarioApoioIndiviudal must be referenced exactly as spelled.
                Case "A_SumarioApoioApagado"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] ([PK_SumarioApoioApagado] INT IDENTITY NOT NULL PRIMARY KEY, FK_SumarioApoioIndiviudal INT NULL, DataSumario DATETIME NULL, FK_TempoLectivo INT NULL, NumeroSumario INT NULL, DescricaoSumario TEXT NULL, DataGravacao DATETIME NULL, Grupo VARCHAR(20) NULL, FK_Professor INT NULL, FK_Disciplina INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(100) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Each row holds one SIGE3 level for a school and AnoLectivo.
                ' D_EquivEscalaoSIGE3Escaloes rows hang from it through FK_EquivEscalaoSIGE3.
                Case "D_EquivEscalaoSIGE3"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EquivEscalaoSIGE3 INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, AnoLectivo INT NULL, IDEscalaoNormalSIGE3 INT NULL, EscalaoNormalSIGE3 VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' EscalaoInovar and EscalaoSIGE3 are both text, with IDEscalaoSIGE3 as an INT
                ' beside them. One parent row can have many such pairs.
                Case "D_EquivEscalaoSIGE3Escaloes"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EquivEscalaoSIGE3Escaloes INT IDENTITY PRIMARY KEY, FK_EquivEscalaoSIGE3 INT NULL, EscalaoInovar VARCHAR(50) NULL, IDEscalaoSIGE3 INT NULL, EscalaoSIGE3 VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' Files are stored in the IMAGE column FicheiroAnexo, one row per file, each tied
                ' to M_MatriculaAlunoPAP.
                Case "DossierPAP_AlunoProfissional"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_DossierPAPAlunoProfissional INT IDENTITY PRIMARY KEY, FK_MatriculaAlunoPAP INT NULL, Data DATETIME NULL, Assunto VARCHAR(255) NULL, NomeFicheiro VARCHAR(255) NULL, FicheiroAnexo IMAGE NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The columns match DossierPAP_AlunoProfissional, but the parent is
                ' M_MatriculaAlunoFCT.
                Case "DossierFCT_AlunoProfissional"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_DossierFCTAlunoProfissional INT IDENTITY PRIMARY KEY, FK_MatriculaAlunoFCT INT NULL, Data DATETIME NULL, Assunto VARCHAR(255) NULL, NomeFicheiro VARCHAR(255) NULL, FicheiroAnexo IMAGE NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The audit columns are not last here: NumMinutosUmTempoLectivo and Activa follow
                ' them. Column order matters only to code that reads columns by position.
                Case "D_EscolasAgrupamento"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EscolaAgrupamento INT IDENTITY PRIMARY KEY, CodigoEscola VARCHAR(50) NULL, CodigoEscolaMISI VARCHAR(50) NULL, NomeEscola VARCHAR(255) NULL, FK_Escola INT NULL, FK_EscolaSede INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL, NumMinutosUmTempoLectivo FLOAT NULL, Activa BIT NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' GROUP BY on code and name collapses duplicate pairs produced by the join.
                    ' Only one school appears in the row that gets copied.
                    Sql = "SELECT D_EscolasMISI.Cod_Escola, D_EscolasMISI.Nome FROM D_Escola INNER JOIN  D_EscolasMISI ON D_Escola.FK_EscolaMISI = D_EscolasMISI.PK_EscolaMISI GROUP BY D_EscolasMISI.Cod_Escola, D_EscolasMISI.Nome "

                    ' The source rows are read through the provider named "SubsonicProvider",
                    ' whatever NomeProvider is. The insert below goes through NomeProvider. The
                    ' query needs D_Escola and D_EscolasMISI to exist on that connection. If it
                    ' fails, the exception reaches the Catch after the CREATE already ran.
                    Dim ds As DataSet = GetDataSet(DataService.GetInstance("SubsonicProvider").DefaultConnectionString, Sql)

                    ' The SELECT has GROUP BY but no ORDER BY. When several distinct code and name
                    ' pairs come back, the server decides which one arrives first and is therefore
                    ' copied.
                    For Each row As DataRow In ds.Tables(0).Rows

                        Dim CodEscola As String = ""
                        Dim NomeEscola As String = ""

                        ' CStr on DBNull.Value throws InvalidCastException. These checks turn a
                        ' NULL code or name into an empty string instead, so the insert still
                        ' runs.
                        If row("Cod_Escola") IsNot DBNull.Value Then
                            CodEscola = CStr(row("Cod_Escola"))
                        End If
                        If row("Nome") IsNot DBNull.Value Then
                            NomeEscola = CStr(row("Nome"))
                        End If

                        ' The column list ends with a space, so the VALUES text can be appended
                        ' directly. It names 11 columns and the VALUES list supplies 11 values in
                        ' the same order.
                        Sql = "INSERT INTO D_EscolasAgrupamento (CodigoEscola, CodigoEscolaMISI, NomeEscola, FK_Escola, FK_EscolaSede, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, NumMinutosUmTempoLectivo, Activa) "
                        ' CodEscola fills both CodigoEscola and CodigoEscolaMISI. Single quotes
                        ' are doubled so a name such as O'Neil stays inside the string literal.
                        ' FK_Escola is 1, FK_EscolaSede is -1, each lesson is seeded as 45
                        ' minutes, and the row is marked active.
                        Sql = Sql & "VALUES('" & Replace(CodEscola, "'", "''") & "', '" & Replace(CodEscola, "'", "''") & "', '" & Replace(NomeEscola, "'", "''") & "', 1, -1, GETDATE(), 'INOVAR + AZ', GETDATE(), 'INOVAR + AZ', 45, 1)"
                        ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                        ' Only the first row of the grouped result is copied, because the loop
                        ' ends after one insert. An empty result inserts nothing and leaves
                        ' D_EscolasAgrupamento empty. The existence check above returns early on
                        ' later calls, so this copy is not tried again.
                        Exit For

                    Next

                ' Each row holds one login for one FK_Aluno. There is no unique constraint on
                ' FK_Aluno or Login.
                Case "LoginDoAluno"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_LoginDoAluno INT IDENTITY PRIMARY KEY, FK_Aluno INT NULL, Login VARCHAR(50) NULL, Password VARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The key PK_NumeroInternoEnes differs in case and ending from the table name
                ' C_NumeroInternoENE, so it cannot be derived from the table name.
                Case "C_NumeroInternoENE"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_NumeroInternoEnes INT IDENTITY PRIMARY KEY, FK_Aluno INT NULL, Codigo VARCHAR(50) NULL, AnoLectivo INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' FK_MediaCorretiva must be used exactly as spelled. The five references are plain
                ' INT columns with no constraints.
                Case "M_EstatutoAlunoSumarioRecupera"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EstatutoAlunoSumarioRecupera INT IDENTITY PRIMARY KEY, FK_MediaCorretiva INT NULL, FK_MedidaRecuperacao INT NULL, FK_Sumario INT NULL, FK_LinhaMatriculaFalta INT NULL, FK_TempoTipoFalta INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "_NomeBDProfissional"
                    ' This is the only table here with no identity key and no primary key. It has
                    ' a single nullable INT column.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (ID INT NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' CodigoInterno is an INT kept apart from the identity key. Abreviatura allows 50
                ' characters.
                Case "D_Averbamento"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Averbamento INT IDENTITY PRIMARY KEY, CodigoInterno INT NULL, Abreviatura VARCHAR(50) NULL, Averbamento VARCHAR(100) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' All four rows go in one batch, separated by semicolons, in a single
                    ' ExecuteSQL call. CodigoInterno runs from 1 to 4, and each abbreviation is
                    ' stored alongside its description.
                    Sql = "INSERT INTO D_Averbamento (CodigoInterno, Abreviatura, Averbamento, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (1, 'TRAN', 'Transita', GETDATE(), 'INOVAR + AZ - 2012.93', GETDATE(), 'INOVAR + AZ - 2012.93'); "
                    Sql = Sql & "INSERT INTO D_Averbamento (CodigoInterno, Abreviatura, Averbamento, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (2, 'N/TRA', 'Não Transita', GETDATE(), 'INOVAR + AZ - 2012.93', GETDATE(), 'INOVAR + AZ - 2012.93'); "
                    Sql = Sql & "INSERT INTO D_Averbamento (CodigoInterno, Abreviatura, Averbamento, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (3, 'CONC', 'Concluiu', GETDATE(), 'INOVAR + AZ - 2012.93', GETDATE(), 'INOVAR + AZ - 2012.93'); "
                    Sql = Sql & "INSERT INTO D_Averbamento (CodigoInterno, Abreviatura, Averbamento, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (4, 'N/CONC', 'Não Concluiu', GETDATE(), 'INOVAR + AZ - 2012.93', GETDATE(), 'INOVAR + AZ - 2012.93'); "
                    ' On an empty table the four rows get keys 1 to 4, equal to CodigoInterno. The
                    ' batch ends with a semicolon and a space, which SQL Server accepts.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "D_Log"
                    ' D_Log keeps only CreatedOn and CreatedBy, so entries are written once and
                    ' never modified. Ficheiro is an IMAGE column for an attached file, stored
                    ' together with NomeFicheiro.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Log INT IDENTITY PRIMARY KEY, IP VARCHAR(50) NULL, Tipo VARCHAR(250) NULL, Descricao TEXT NULL, Ficheiro IMAGE NULL, NomeFicheiro VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' This file table hangs from M_EquipaPedagogicaActas through
                ' FK_EquipaPedagogicaActas and keeps the bytes in FicheiroAnexo.
                Case "FicheiroAtasDTProfissional"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_FicheiroAtasDTProfissional INT IDENTITY PRIMARY KEY, FK_EquipaPedagogicaActas INT NULL, Assunto VARCHAR(255) NULL, NomeFicheiro VARCHAR(255) NULL, FicheiroAnexo IMAGE NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' The columns match FicheiroAtasDTProfissional, but the parent is
                ' M_ActasDireccaoCurso through FK_ActaDireccaoCurso.
                Case "FicheiroAtasDCProfissional"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_FicheiroAtasDCProfissional INT IDENTITY PRIMARY KEY, FK_ActaDireccaoCurso INT NULL, Assunto VARCHAR(255) NULL, NomeFicheiro VARCHAR(255) NULL, FicheiroAnexo IMAGE NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' CodigoFSE is text, and FK_Misi is a plain INT reference beside it.
                Case "D_NacionalidadeFSE"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_NacionalidadeFSE INT IDENTITY PRIMARY KEY, CodigoFSE VARCHAR(50) NULL, Designacao VARCHAR(255) NULL, FK_Misi INT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' The FSE nationality rows are inserted only when this table is first created.
                    Actualizacoes_Scripts.CriaRegistosNacionalidadeFSE(NomeProvider)

                Case "D_TipoSumario"
                    ' The missing space in "PRIMARY KEY,Tipo" is harmless, because the comma
                    ' separates the columns.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_TipoSumario INT IDENTITY PRIMARY KEY,Tipo INT NULL, Descricao VARCHAR(100) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                    ' These three rows are sent as one batch. Tipo 0 is the catch-all entry, with
                    ' 1 and 2 after it. The last statement has no trailing semicolon, and none is
                    ' needed because it ends the batch.
                    Sql = "INSERT INTO D_TipoSumario (Tipo, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (0, 'Indeterminadoo', GETDATE(), 'INOVAR + AZ - 2012.169', GETDATE(), 'INOVAR + AZ - 2012.169'); "
                    Sql = Sql & "INSERT INTO D_TipoSumario (Tipo, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (1, 'Aula Teórica', GETDATE(), 'INOVAR + AZ - 2012.169', GETDATE(), 'INOVAR + AZ - 2012.169'); "
                    Sql = Sql & "INSERT INTO D_TipoSumario (Tipo, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (2, 'Aula Prática', GETDATE(), 'INOVAR + AZ - 2012.169', GETDATE(), 'INOVAR + AZ - 2012.169') "
                    ' Tipo starts at 0 here, so on an empty table keys 1, 2 and 3 hold Tipo 0, 1
                    ' and 2. Key and Tipo differ by one, unlike D_Averbamento.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                ' AnoLetivo is spelled without the c used in many other tables. Mes is a plain INT
                ' with no range check. CreatedBy and ModifiedBy allow 100 characters.
                Case "D_EstatutoAlunoMesesBloqueados"
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_EstatutoAlunoMesesBloqueados INT IDENTITY PRIMARY KEY, FK_Escola INT NULL, AnoLetivo INT NULL, Mes INT NULL, Bloqueado BIT NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(100) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(100) NULL)"
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "D_Professor"
                    ' These three pieces join into one CREATE. Each ends with a comma and a space,
                    ' except the last, which closes the column list.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_Professor INT IDENTITY PRIMARY KEY, Nome VARCHAR(255) NULL, NomeReduzido VARCHAR(50) NULL, "
                    Sql = Sql & "NumeroContribuinte VARCHAR(50) NULL, Email VARCHAR(255) NULL, Apagado BIT NULL, Telefone VARCHAR(50) NULL, NumBI INT NULL, FK_Escola INT NULL, "
                    Sql = Sql & "CreatedOn DATETIME NULL, CreatedBy VARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL, FK_Pessoal INT NULL, ProfessorExternoEscola BIT NULL, NumID varchar(255) NULL)"
                    ' NumBI is an INT while NumID is varchar(255), so the two identifiers are
                    ' stored in different types. FK_Pessoal, ProfessorExternoEscola and NumID come
                    ' after the audit columns.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)

                Case "D_LigacaoUtilizadorProfessor"
                    ' This table only links a user to a teacher and carries no audit columns.
                    Sql = "CREATE TABLE [dbo].[" & NomeTabela & "] (PK_LigacaoUtilizadorProfessor INT IDENTITY PRIMARY KEY, FK_Utilizador INT NULL, FK_Professor INT NULL)"
                    ' This table links a user to a teacher in its own rows. RM_Utilizador also has
                    ' an FK_Professor column, and nothing here keeps the two in agreement.
                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql)


            End Select

        Catch ex As Exception
            ' Every failure ends here, from the existence check, a CREATE, a seed insert or a
            ' helper call. The Sub never rethrows, so the caller cannot tell whether the table was
            ' created or fully seeded. With VersaoWeb the message goes to the update error log,
            ' tagged with the table name; otherwise it is shown to the user.
            If VersaoWeb = True Then
                ' The first argument is the table name wrapped in a fixed prefix. For NomeTabela
                ' "D_Log" it reads Criar Tabela 'D_Log'. Only ex.Message is passed on, not the
                ' stack trace or any inner exception.
                DAL.ActualizacaoService.EscreveLogErro("Criar Tabela '" & NomeTabela & "'", ex.Message)
            Else
                ' MsgBox is modal and blocks the calling thread until the user closes it, so this
                ' path needs an interactive desktop session.
                MsgBox(ex.Message)
            End If
        End Try

    End Sub

End Class
