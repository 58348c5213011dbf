' Refreshes the profession reference data in the database chosen by provider name by staging new
' values in temporary tables and merging them into the permanent tables.
' ActualizaClassesProfissoes fills Tmp_ClassesProfissoes from a fixed list of class codes and
' names. It then overwrites the names of matching D_ClasseProfissaoMISI rows and inserts any
' classes that are missing. ActualizaProfissoes calls two helpers that prepare
' Tmp_RelacaoProfissoes and Tmp_Profissoes, renames old profession codes in D_ProfissaoMISI to new
' ones, and inserts professions still absent. Each method then drops its staging tables and
' ignores any error from that drop.
Imports MilaLia.Core.Ext
Imports System.Text
Imports SubSonic


Partial Public Class Actualizacoes_Scripts_Profissoes

    ''' <summary>
    ''' Existing classes are matched by CodClasseProf and only their Classe_Profissao text is
    ''' overwritten. Staged codes with no matching row are inserted. Rows whose code is not in the
    ''' fixed list stay as they are, so running the method again changes nothing further.
    ''' </summary>
    Public Shared Sub ActualizaClassesProfissoes(ByVal NomeProvider As String)
        Dim DsProfissoes, DsTabelaProfissoes As DataSet
        Dim ConstSql As String
        Dim Sql As New StringBuilder

        ConstSql = ""
        ' A staging table left over from an earlier run that stopped before its final DROP is
        ' removed here, so the CREATE below does not fail on an existing table.
        If Actualizacoes_Funcoes.VerificaExisteTabela("Tmp_ClassesProfissoes", NomeProvider) Then
            ConstSql = "DROP TABLE Tmp_ClassesProfissoes "
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)
        End If

        ' The staging table has no key and its columns allow NULL, so uniqueness of CodClasse
        ' depends only on the list below, which gives each code once.
        ConstSql = "CREATE TABLE [dbo].Tmp_ClassesProfissoes (CodClasse VARCHAR(50) NULL, Classe VARCHAR(255) NULL) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)

        ' All the inserts are joined into one semicolon-separated batch, so the staging table is
        ' filled by a single ExecuteSQL call instead of one call per class.
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('01', 'Oficiais das Forças Armadas'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('02', 'Sargentos das Forças Armadas'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('03', 'Outro Pessoal das Forças Armadas'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('11', 'Representantes do poder legislativo e de órgãos executivos, dirigentes superiores da Administração Pública, de organizações especializadas, directores e gestores de empresas'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('12', 'Directores de serviços administrativos e comerciais'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('13', 'Directores de produção e de serviços especializados'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('14', 'Directores de hotelaria, restauração, comércio e de outros serviços'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('21', 'Especialistas das ciências físicas, matemáticas, engenharias e técnicas afins'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('22', 'Profissionais de saúde'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('23', 'Professores'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('24', 'Especialistas em finanças, contabilidade, organização administrativa, relações públicas e comerciais'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('25', 'Especialistas em tecnologias de informação e comunicação (TIC)'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('26', 'Especialistas em assuntos jurídicos, sociais, artísticos e culturais'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('31', 'Técnicos e profissões das ciências e engenharia, de nível intermédio'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('32', 'Técnicos e profissionais, de nível intermédio da saúde'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('33', 'Técnicos de nível intermédio, das áreas financeira, administrativa e dos negócios'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('34', 'Técnicos de nível intermédio dos serviços jurídicos, sociais, desportivos, culturais e similares'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('35', 'Técnicos das tecnologias de informação e comunicação'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('41', 'Empregados de escritório, secretários em geral e operadores de processamento de dados'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('42', 'Pessoal de apoio directo a clientes'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('43', 'Operadores de dados, de contabilidade, estatística, de serviços financeiros e relacionados com o registo'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('44', 'Outro pessoal de apoio de tipo administrativo'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('51', 'Trabalhadores dos serviços pessoais'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('52', 'Vendedores'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('53', 'Trabalhadores dos cuidados pessoais e similares'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('54', 'Pessoal dos serviços de protecção e segurança'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('61', 'Agricultores e trabalhadores qualificados da agricultura e produção animal, orientados para o mercado'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('62', 'Trabalhadores qualificados da floresta, pesca e caça, orientados para o mercado'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('63', 'Agricultores, criadores de animais, pescadores, caçadores e colectores, de subsistência'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('71', 'Trabalhadores qualificados da construção e similares, excepto electricista'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('72', 'Trabalhadores qualificados da metalurgia, metalomecânica e similares'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('73', 'Trabalhadores qualificados da impressão, do fabrico de instrumentos de precisão, joalheiros, artesãos e similares'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('74', 'Trabalhadores qualificados em electricidade e em electrónica'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('75', 'Trabalhadores da transformação de alimentos, da madeira, do vestuário e outras indústrias e artesanato'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('81', 'Operadores de instalações fixas e máquinas'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('82', 'Trabalhadores da montagem'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('83', 'Condutores de veículos e operadores de equipamentos móveis'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('91', 'Trabalhador de limpeza'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('92', 'Trabalhadores não qualificados da agricultura, produção animal, pesca e floresta'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('93', 'Trabalhadores não qualificados da indústria extractiva, construção, indústria transformadora e transportes'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('94', 'Assistentes na preparação de refeições'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('95', 'Vendedores ambulantes (excepto de alimentos) e prestadores de serviços na rua'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('96', 'Trabalhadores dos resíduos e de outros serviços elementares'); ")
        Sql.Append("INSERT INTO Tmp_ClassesProfissoes (CodClasse, Classe) VALUES ('99', 'Outra') ")

        ' The batch is passed with 6000 as a third argument, which the other ExecuteSQL calls in
        ' this file do not pass.
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, Sql.ToString, 6000)


        DsProfissoes = New DataSet
        DsTabelaProfissoes = New DataSet

        ' This snapshot is read before any update. The insert check further down can still rely on
        ' it because the updates change only the name column and never CodClasseProf.
        ConstSql = "SELECT PK_ClasseProfissaoMISI, CodClasseProf FROM D_ClasseProfissaoMISI "
        DsProfissoes = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)

        ConstSql = "SELECT CodClasse, Classe FROM Tmp_ClassesProfissoes "
        DsTabelaProfissoes = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)

        For Each DrP As DataRow In DsProfissoes.Tables(0).Rows
            ' For a stored code of '23' the filter is CodClasse = '23'. Because staged codes are
            ' distinct, each existing class gets at most one UPDATE.
            For Each Drtmp As DataRow In DsTabelaProfissoes.Tables(0).Select("CodClasse = '" & CStr(DrP("CodClasseProf")) & "'")

                ' Quotes in the staged name are doubled so the SQL literal stays intact. The key
                ' is converted with CInt, so it is written into the statement as a bare number.
                ConstSql = "UPDATE D_ClasseProfissaoMISI SET Classe_Profissao = '" & Replace(CStr(Drtmp("Classe")), "'", "''") & "' WHERE (PK_ClasseProfissaoMISI = " & CInt(DrP("PK_ClasseProfissaoMISI")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)
            Next
        Next

        ' Every staged code that is absent from the snapshot becomes a new row. For example, a
        ' missing '25' is inserted with CodClasseProf '25', the TIC class name and IDWinga '25',
        ' because IDWinga is given the same code text.
        For Each Drtmp As DataRow In DsTabelaProfissoes.Tables(0).Rows
            If DsProfissoes.Tables(0).Select("CodClasseProf = '" & CStr(Drtmp("CodClasse")) & "'").Length = 0 Then
                ConstSql = "INSERT INTO D_ClasseProfissaoMISI (CodClasseProf, Classe_Profissao, IDWinga) VALUES ('" & Replace(CStr(Drtmp("CodClasse")), "'", "''") & "', '" & Replace(CStr(Drtmp("Classe")), "'", "''") & "', '" & Replace(CStr(Drtmp("CodClasse")), "'", "''") & "')"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)
            End If
        Next

        ' If this drop fails the error is discarded and the table stays in the database. The
        ' existence check at the start of the next run then removes it.
        Try
            ConstSql = "DROP TABLE Tmp_ClassesProfissoes "
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Remaps each D_ProfissaoMISI row whose CodProf appears as CodProfAntigo in the relation
    ''' table, giving it the new code and name. It then inserts every profession from Tmp_Profissoes
    ''' whose code is still missing after the remapping. Rows with codes absent from the relation
    ''' table keep their old values.
    ''' </summary>
    Public Shared Sub ActualizaProfissoes(ByVal NomeProvider As String)

        Dim ConstSql As String = ""

        ' CRIAR TABELA COM A DE-PARA DAS PROFISSOES ANTIGAS PARA AS NOVAS
        CriaTabelaRelacaoProfissoes(NomeProvider)
        ' Both calls must run before the SELECTs below, because those SELECTs read
        ' Tmp_RelacaoProfissoes and Tmp_Profissoes.
        CriaTabelaProfissoes(NomeProvider)


        Dim DsProfissoes, DsTabelaRel, DsTabelaProfissoes As DataSet
        DsProfissoes = New DataSet
        DsTabelaRel = New DataSet
        DsTabelaProfissoes = New DataSet

        ' This DataTable is loaded only once. It is kept in step with the database by hand inside
        ' the remap loop, and the insert loop then uses it as its list of existing codes.
        ConstSql = "SELECT PK_ProfissaoMISI, CodProf, Profissao, Classe_id, IDWingaN, IDWingaT FROM D_ProfissaoMISI "
        DsProfissoes = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)

        ConstSql = "SELECT CodProfAntigo, CodProfNovo, NomeProfNovo FROM Tmp_RelacaoProfissoes "
        DsTabelaRel = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)

        ConstSql = "SELECT CodProf, NomeProf FROM Tmp_Profissoes "
        DsTabelaProfissoes = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)


        For Each DrP As DataRow In DsProfissoes.Tables(0).Rows
            ' The Select result is fixed before the loop body runs. If several relation rows share
            ' the same old code, each one issues an UPDATE on the same key, and the last of them
            ' decides the stored code and name.
            For Each DRel As DataRow In DsTabelaRel.Tables(0).Select("CodProfAntigo = '" & CStr(DrP("CodProf")) & "'")

                ConstSql = "UPDATE D_ProfissaoMISI SET CodProf = '" & Replace(CStr(DRel("CodProfNovo")), "'", "''") & "', Profissao = '" & Replace(CStr(DRel("NomeProfNovo")), "'", "''") & "' WHERE (PK_ProfissaoMISI = " & CInt(DrP("PK_ProfissaoMISI")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)
                ' Without this write-back, the insert loop would still see the old code for each
                ' remapped profession and would add a second row with the new code.
                DrP("CodProf") = DRel("CodProfNovo")

            Next
        Next

        For Each Drtmp As DataRow In DsTabelaProfissoes.Tables(0).Rows
            ' The check compares against the codes as updated by the remapping above.
            If DsProfissoes.Tables(0).Select("CodProf = '" & CStr(Drtmp("CodProf")) & "'").Length = 0 Then
                ' Three columns are derived from the code. For CodProf '2512' the row gets
                ' Classe_id '25' (the first two characters), IDWingaN 2512 (CInt) and IDWingaT
                ' '2512'. A code of '0110' gives Classe_id '01' and IDWingaN 110. A non-numeric
                ' code makes CInt throw, which ends the method before the staging tables are
                ' dropped.
                ConstSql = "INSERT INTO D_ProfissaoMISI (CodProf, Profissao, Classe_id, IDWingaN, IDWingaT) "
                ConstSql = ConstSql & "VALUES ('" & Replace(CStr(Drtmp("CodProf")), "'", "''") & "', '" _
                                                  & Replace(CStr(Drtmp("NomeProf")), "'", "''") & "', '" _
                                                  & Replace(Mid(CStr(Drtmp("CodProf")), 1, 2), "'", "''") & "', " _
                                                  & CInt(Drtmp("CodProf")) & ", '" _
                                                  & Replace(CStr(Drtmp("CodProf")), "'", "''") & "')"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)

            End If
        Next

        ' Both drops are sent in one batch. Errors are swallowed, so the updates and inserts
        ' already made remain in place whether or not the cleanup succeeds.
        Try
            ConstSql = "DROP TABLE Tmp_RelacaoProfissoes; "
            ConstSql = ConstSql + "DROP TABLE Tmp_Profissoes"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, ConstSql)
        Catch ex As Exception

        End Try
    End Sub

End Class
