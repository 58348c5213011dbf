' Copies teachers from the professional database into the identification database and gives each
' one a login in the users database. Importa stores the three connection strings in fields and
' looks up the 'Pessoal Docente' profile of the 'InovarAlunos' application. For each qualifying
' teacher row it calls InsereProfessor, which finds or creates the identification record.
' InsereProfessorUtilizador then creates or links the user, its profile membership and the teacher
' link, and records old-to-new user keys in Equivalencia, which Importa returns.
' VerificaCnnUtilizadores separately probes the users database and, when that fails, can build the
' user tables with seed data on the other connection.
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Ext
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Public Class ImpProfessoresProfissional

#Region "Vars"
	''' <summary>
	''' Connection strings set by Importa: cnnUtilizadores for users, cnnP for the professional
	''' database and cnnI for identification. The private helpers read these fields, so they depend
	''' on Importa having set them first.
	''' </summary>
	Private cnnUtilizadores As String
	Private cnnP As String
	Private cnnI As String
	''' <summary>
	''' Maps each PK_Utilizador of RM_Utilizador in the professional database to a PK_Utilizador of
	''' Utilizador in the users database. InsereProfessorUtilizador fills it and nothing clears it,
	''' so a second Importa on the same instance returns entries from both runs.
	''' </summary>
	Private Equivalencia As New Dictionary(Of Integer, Integer)
#End Region

#Region "Importa Docentes"
	Public Function Importa(ByVal actualizar As Boolean, ByVal cnnUtilizadores As String) As Dictionary(Of Integer, Integer)
		Me.cnnUtilizadores = cnnUtilizadores
		' The fields are set before any query because every helper reads them rather than taking
		' connections as parameters.
		Me.cnnP = DataService.GetInstance("SubSonicProvider").DefaultConnectionString
		Me.cnnI = DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString

		Dim SQLPerfilDocente As String = "SELECT PerfilDaAplicacao.PK_PerfilDaAplicacao "
		SQLPerfilDocente &= "FROM PerfilDaAplicacao INNER JOIN Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao "
		SQLPerfilDocente &= "WHERE (Aplicacao.Nome = 'InovarAlunos') AND (PerfilDaAplicacao.Nome = 'Pessoal Docente') "
		SQLPerfilDocente &= "GROUP BY PerfilDaAplicacao.PK_PerfilDaAplicacao"
		Dim dtPerfilDocente As DataTable = SQL.Q(cnnUtilizadores, SQLPerfilDocente)
		' -18 stays when the profile query returns no row or when Try cannot read the key, and
		' every profile insert below then uses -18 as FK_PerfilDaAplicacao.
		Dim FKPerfilDocente As Integer = -18
		If dtPerfilDocente.Rows.Count <> 0 Then
			FKPerfilDocente = dtPerfilDocente.Rows(0).Try("PK_PerfilDaAplicacao", -18)
		End If

		' Only teachers not marked deleted and with a non-empty tax number are imported, in name
		' order. Unreadable columns fall back to the defaults given to Try.
		Dim dt As DataTable = SQL.Q(cnnP, "SELECT * FROM P_Professor WHERE (Apagado = 0) AND (NOT NumeroContribuinte IS NULL) AND (NumeroContribuinte <> '') ORDER BY Nome")
		Dim cont As Integer = 0
		For Each dr As DataRow In dt.Rows
			Dim IDProf As Integer = dr.Try("PK_Professor", 0)
			Dim NIF As String = dr.Try("NumeroContribuinte", "")
			Dim Nome As String = dr.Try("Nome", "")
			Dim NomeR As String = dr.Try("NomeReduzido", "")
			Dim Email As String = dr.Try("Email", "no.email@nowhere.com")
			Dim Telefone As String = dr.Try("Telefone", "")
			Dim BI As String = dr.Try("NumeroIdentificacao", "")

			InsereProfessor(IDProf, Nome, NomeR, NIF, Email, Telefone, BI, FKPerfilDocente)

			cont += 1
		Next

		Return Equivalencia
	End Function


	''' <summary>
	''' Looks up the identification teacher by tax number and, when that finds no row (IsNew), by
	''' exact name. InsereProfessor reads a result of 0 as not found.
	''' </summary>
	Private Function VerificaDocenteJaExiste(ByVal NIF As String, ByVal nome As String) As Integer
		Dim dbOBJ As New DALIDENT.Professor(DALIDENT.Professor.Columns.NumeroContribuinte, NIF)
		If dbOBJ.IsNew Then
			dbOBJ = New DALIDENT.Professor(DALIDENT.Professor.Columns.Nome, nome)
		End If
		Return dbOBJ.Pk_Professor
	End Function

	Private Sub InsereProfessor(ByVal IDProf As Integer, ByVal Nome As String, ByVal NomeR As String, ByVal NIF As String, ByVal Email As String, ByVal Telefone As String, ByVal BI As String, ByVal FKPerfilDocente As Integer)
		Dim IDPI As Integer = VerificaDocenteJaExiste(NIF, Nome)
		' A new identification teacher is saved only when neither lookup matched. Its generated
		' key then replaces the 0 so the user link below points at it.
		If IDPI = 0 Then
			Dim dbINS As New DALIDENT.Professor
			dbINS.Nome = Nome
			dbINS.NomeReduzido = NomeR
			dbINS.NumeroContribuinte = NIF
			dbINS.Email = Email
			dbINS.Apagado = False
			dbINS.Telefone = Telefone
			dbINS.NumID = BI
			dbINS.Fk_Escola = 1 'EscolaSede - Provisorio
			dbINS.Save()
			IDPI = dbINS.Pk_Professor
		End If

		InsereProfessorUtilizador(IDProf, IDPI, FKPerfilDocente)
	End Sub

#End Region


#Region "Insere ProfessorUtilizador"

	''' <summary>
	''' Doubles single quotes so a value can sit inside a quoted SQL literal, and turns Nothing into
	''' an empty string. For example, O'Neil becomes O''Neil.
	''' </summary>
	Private Shared Function SqlTexto(ByVal valor As String) As String
		Return If(valor, "").Replace("'", "''")
	End Function

	Private Sub InsereProfessorUtilizador(ByVal IDProfessorProf As Integer, ByVal IDProfIdent As Integer, ByVal FKPerfilDocente As Integer)
		' Only the first user row of the professional teacher is used. A teacher with no user, or
		' with an empty login, gets nothing in the users database.
		Dim dtU As DataTable = SQL.Q(cnnP, "SELECT PK_Utilizador, Login, Password, Email FROM RM_Utilizador WHERE (FK_Professor = " & IDProfessorProf & ") GROUP BY PK_Utilizador, Login, Password, Email")
		If dtU.Rows.Count = 0 Then
			Return
		End If
		Dim IDUtilizador As Integer = dtU.Rows(0).Try("PK_Utilizador", 0)
		Dim Login As String = dtU.Rows(0).Try("Login", "")
		' The password is encrypted with the membership key before it is written, and
		' DaIDUtilizador later matches on this same encrypted text.
		Dim Password As String = dtU.Rows(0).Try("Password", "").Encrypt(MilaLia.Core.Ext.Keys.MembershipPasswordHash)
		Dim Email As String = dtU.Rows(0).Try("Email", "no.email@nowhere.com")
		If Login = "" Then
			Return
		End If

		' dtIUP tells whether the identification teacher is already linked to a user; dtU_I tells
		' whether the login already exists in the users database.
		Dim dtIUP As DataTable = SQL.Q(cnnI, "SELECT * FROM D_LigacaoUtilizadorProfessor WHERE FK_Professor = " & IDProfIdent)

		Dim dtU_I As DataTable = SQL.Q(cnnUtilizadores, "SELECT PK_Utilizador FROM Utilizador WHERE Login = '" & SqlTexto(Login) & "'")

		' Already linked: the mapping is recorded first, then the profile row and the user link
		' are each added only when missing, so repeated imports do not duplicate them.
		If dtIUP.Rows.Count > 0 Then
			Dim IDUser As Integer = dtIUP.Rows(0).Try("FK_Utilizador", 0)
			Equivalencia(IDUtilizador) = IDUser

			Dim dtUNP As DataTable = SQL.Q(cnnUtilizadores, "SELECT * FROM UtilizadorNoPerfil WHERE FK_Utilizador = " & IDUser & " AND FK_PerfilDaAplicacao = " & FKPerfilDocente)
			If dtUNP.Rows.Count = 0 Then
				' The profile row is added only when the linked user key still exists in
				' Utilizador.
				Dim dtUtilizador As DataTable = SQL.Q(cnnUtilizadores, "SELECT PK_Utilizador FROM Utilizador WHERE PK_Utilizador = " & IDUser & " GROUP BY PK_Utilizador")
				If dtUtilizador.Rows.Count <> 0 Then
					SQL.X(cnnUtilizadores, "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (" & IDUser & ", " & FKPerfilDocente & ", 1)")
				End If
			End If

			Dim dtProf As DataTable = SQL.Q(cnnI, "SELECT * FROM D_LigacaoUtilizadorProfessor WHERE FK_Utilizador = " & IDUser)
			If dtProf.Rows.Count = 0 Then
				SQL.X(cnnI, "INSERT INTO D_LigacaoUtilizadorProfessor (FK_Utilizador, FK_Professor) VALUES (" & IDUser & ", " & IDProfIdent & ")")
			End If
		Else
			' Not linked: a user is created only when the login is free. If the login is taken,
			' nothing is inserted and no mapping is recorded for this teacher.
			If dtU_I.Rows.Count = 0 Then
				SQL.X(cnnUtilizadores, "INSERT INTO Utilizador (Login, Password, Email, EscolaSede, PodeApagar) VALUES ('" & SqlTexto(Login) & "', '" & SqlTexto(Password) & "', '" & SqlTexto(Email) & "', 1, 1)")
				' The new key is read back by login and encrypted password. A result of 0 stops
				' the method before the mapping, profile and link are written.
				Dim IDInsert As Integer = DaIDUtilizador(Login, Password)
				If IDInsert = 0 Then
					Return
				End If

				Equivalencia(IDUtilizador) = IDInsert

				SQL.X(cnnUtilizadores, "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (" & IDInsert & ", " & FKPerfilDocente & ", 1)")
				SQL.X(cnnI, "INSERT INTO D_LigacaoUtilizadorProfessor (FK_Utilizador, FK_Professor) VALUES (" & IDInsert & ", " & IDProfIdent & ")")
			End If

		End If
	End Sub
	''' <summary>
	''' Returns the first PK_Utilizador matching both login and password, with both values quoted
	''' through SqlTexto.
	''' </summary>
	Private Function DaIDUtilizador(ByVal Login As String, ByVal Passw As String) As Integer
		Dim dt As DataTable = SQL.Q(cnnUtilizadores, "SELECT PK_Utilizador FROM Utilizador WHERE (Login = '" & SqlTexto(Login) & "') AND (Password = '" & SqlTexto(Passw) & "') GROUP BY PK_Utilizador")
		Return dt.FirstCell(0)
	End Function

	''' <summary>
	''' Returns True when the Utilizador table can be queried on cnnU. Otherwise it returns False,
	''' after possibly building the schema on cnnProf.
	''' </summary>
	Public Function VerificaCnnUtilizadores(ByVal cnnU As String, ByVal cnnProf As String) As Boolean
		Try
			SQL.X(cnnU, "SELECT * FROM Utilizador")
			Try
				' A users database without a Versao table gets its Password column widened to 500
				' characters, the same width as in the schema created below.
				SQL.X(cnnU, "SELECT * FROM Versao")
			Catch ex As Exception
				SQL.X(cnnU, "ALTER TABLE Utilizador ALTER COLUMN Password VARCHAR(500) NULL")
			End Try
			Return True
		Catch ex As Exception
			' If cnnProf already has Aplicacao rows, nothing is created. A failure of this query
			' is swallowed and creation proceeds.
			Try
				Dim dt As DataTable = SQL.Q(cnnProf, "SELECT * FROM Aplicacao")
				If dt.Rows.Count > 0 Then
					Return False
				End If
			Catch ex2 As Exception
			End Try

			' Creates the five user tables on cnnProf. It then seeds the InovarAlunos application
			' and fifteen profiles with FK_Aplicacao 1, including the 'Pessoal Docente' profile
			' that Importa looks up.
			SQL.X(cnnProf, "CREATE TABLE [dbo].[Aplicacao] (PK_Aplicacao INT IDENTITY PRIMARY KEY, Nome VARCHAR(50) NULL); CREATE TABLE [dbo].[PerfilDaAplicacao] (PK_PerfilDaAplicacao INT IDENTITY PRIMARY KEY, Nome VARCHAR(50) NULL, FK_Aplicacao INT NULL); CREATE TABLE [dbo].[Utilizador] (PK_Utilizador INT IDENTITY PRIMARY KEY, Login VARCHAR(50) NULL, Password VARCHAR(500) NULL, Email VARCHAR(100) NULL, EscolaSede INT NULL, PodeApagar BIT NULL); CREATE TABLE [dbo].[UtilizadorNoPerfil] (PK_UtilizadorNoPerfil INT IDENTITY PRIMARY KEY, FK_Utilizador INT NULL, FK_PerfilDaAplicacao INT NULL, PodeApagar BIT NULL); CREATE TABLE [dbo].[NomesUtilizadores] (PK_NomeUtilizador INT IDENTITY PRIMARY KEY, FK_Utilizador INT NULL, Nome VARCHAR(255) NULL, CreatedOn DATETIME NULL, CreatedBy VARCHAR(50), ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(50) NULL);")
			SQL.X(cnnProf, "INSERT INTO Aplicacao (Nome) VALUES ('InovarAlunos');")
			SQL.X(cnnProf, "INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Supervisor', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Pessoal Administrativo', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Pessoal Docente', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Aluno', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Conselho Executivo', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('OTL', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Consulta', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Coordenador EFA', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Auxiliar-Portaria', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Coordenador DT', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Marcação Faltas', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Docente Educação Especial', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Consulta Turmas', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Município', 1);INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES ('Matricula', 1);")
			' False is returned even after the tables have been created.
			Return False
		End Try

	End Function

#End Region

End Class
