Partial Public Class Actualizacoes_Scripts_Profissoes

    ''' <summary>
    ''' Cria Tabela Temporária com Relações de códigos das Profissões
    ''' </summary>
    Public Shared Sub CriaTabelaRelacaoProfissoes(ByVal NomeProvider As String)
        ' Rebuilds the mapping from old to new occupation codes from scratch on every call: check,
        ' drop, create, then nine insert batches of fixed rows. Apart from the provider name, it
        ' reads no input and returns nothing. The rows below are the only data, so the mapping
        ' changes only by editing these literals. Each row pairs an old code and name with a new
        ' code and name. The relation is many-to-one, and several code values appear in both code
        ' columns with different meanings, so the table must be applied to each stored code
        ' exactly once.
        Dim Comando As String
        ' The builder holds one batch of INSERT statements at a time as plain text. Nothing
        ' reaches the database until ExecuteSQL is called with it, and the builder is replaced
        ' after each call.
        Dim sqlinsert As New System.Text.StringBuilder
#Region " Profissões "

        ' Comando holds the single DDL statements, while the INSERT rows go through the builder.
        ' Starting it empty leaves no earlier text in the variable when the table does not exist
        ' and the drop branch is skipped. On either path it is assigned the CREATE text before its
        ' next use.
        Comando = ""
        ' The table is checked first because CREATE TABLE fails when the name is already taken,
        ' and because rows left by an earlier run would otherwise mix with this run's rows.
        ' Dropping also makes the method repeatable. Running it again after a run that stopped
        ' partway starts from an empty table instead of adding to whatever rows were left behind.
        If Actualizacoes_Funcoes.VerificaExisteTabela("Tmp_RelacaoProfissoes", NomeProvider) Then
            ' The table name is written out in the existence check, this drop, the create, and
            ' every INSERT below. Renaming the table means changing all of them. Otherwise the
            ' check and drop would look for a name that the create and inserts never use.
            Comando = "DROP TABLE Tmp_RelacaoProfissoes "
            ' The drop is sent on its own, before and apart from the create. If the create then
            ' fails, the database is left with no mapping table at all rather than the previous
            ' copy.
            Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, Comando)
        End If
        ' This is a regular table in dbo, not a # temporary table. It therefore outlives the
        ' connection used by each ExecuteSQL call and stays until the next run drops it, so later
        ' steps that connect on their own can still read it. All four columns are nullable and
        ' there is no key or unique constraint, so the table accepts the same old code twice. A
        ' join on CodProfAntigo would then return one row per copy and touch each matching record
        ' more than once. The columns are VARCHAR while every literal below is an N'' Unicode
        ' string, so on insert each name is converted to the code page of the column's collation.
        ' Accented letters are kept only as far as that code page holds them.
        Comando = "CREATE TABLE [dbo].Tmp_RelacaoProfissoes (CodProfAntigo VARCHAR(50) NULL, NomeProfAntigo VARCHAR(255) NULL, CodProfNovo VARCHAR(50) NULL, NomeProfNovo VARCHAR(255) NULL) "
        ' The check, drop, create and every batch all resolve their connection through the same
        ' NomeProvider. All of them therefore work against the database configured for that
        ' provider name.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, Comando)

        ' Codes are text, not numbers. '0110' keeps its leading zero only because the column is
        ' VARCHAR; converting it to an integer gives 110, which no longer matches any
        ' four-character code stored as text. Every value is a quoted literal inside the SQL text.
        ' A name containing an apostrophe would have to be written with the quote doubled (''), or
        ' it would end the literal early and break the whole batch. The rows are kept in ascending
        ' order of old code, which makes a second row for the same old code easy to see when one
        ' is added.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'0110', N'Oficiais', N'0112', N'Oficiais do Exército (NE)'); ")
        ' Old 0110, 0120 and 0130 become 0112, 0212 and 0312. In these three rows the third
        ' character of the old code becomes the second of the new one, so 0120 gives 0, then 2,
        ' then 12. No other rows follow an arithmetic rule like this, so a new code has to be read
        ' from its row and not computed. None of 0112, 0212 or 0312 appears in CodProfAntigo, so a
        ' converted military code finds no row if it is looked up again.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'0120', N'Sargentos', N'0212', N'Sargentos do Exército (NE)'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'0130', N'Praças', N'0312', N'Praças do Exército (NE)'); ")
        ' Old names are in title case and new names are mostly in sentence case, as here. Name
        ' text is therefore not a way to pair the two sides; the code columns are the link. New
        ' 1112 has no row in CodProfAntigo, so a record converted to it finds nothing on a
        ' repeated lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1120', N'Quadros Superiores da Administração Pública', N'1112', N'Dirigente superior da Administração Pública'); ")
        ' Many new names, like this one, end in a space, and a few end in two. These are stored as
        ' written. Comparisons in SQL Server ignore them; display and .NET comparisons do not.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1143', N'Dirigentes e Quadros Superiores de Organizações Humanitárias e Outras Organizações Especializadas', N'1114', N'Dirigente de organizações de interesse especial '); ")
        ' Old 1210 maps to new 1120, and old 1120 two rows up maps to new 1112. Applied once, a
        ' record holding 1210 ends at 1120. Applied a second time to the same records, it would
        ' move on to 1112. Nothing in the table marks which side a value came from, so repeated
        ' passes keep shifting codes along such chains.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1210', N'Directores Gerais', N'1120', N'Director geral e gestor executivo, de empresas '); ")
        ' Old 1221 leaves the 12xx range for 1311. New 1221 is what old 1233 becomes further down.
        ' A record from 1233 therefore reads 1221 after one lookup and 1311 after a second. 1311
        ' maps to itself, so any further lookups leave it at 1311.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1221', N'Directores de Produção e Exploração Agrícola e Similares', N'1311', N'Directores de produção na agricultura, produção animal e floresta'); ")
        ' Old 1222 and old 1312 both become 1321. New 1222 is the target of old 1234, so a record
        ' starting at 1234 would reach 1321 if it were looked up twice. 1321 has no row of its own
        ' in CodProfAntigo, so the drift stops there.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1222', N'Directores de Produção das Indústrias Transformadora e Extractiva', N'1321', N'Director das indústrias transformadoras'); ")
        ' Old 1223 and old 1313 both become 1323. Old 1237 becomes 1223, so the same two-step
        ' drift applies: 1237 gives 1223 on the first lookup and 1323 on a second, after which no
        ' row matches.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1223', N'Directores de Construção Civil e Obras Públicas', N'1323', N'Director das indústrias de construção e de engenharia civil'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1224', N'Directores do Comércio Grossista e Retalhista', N'1420', N'Directores e gerentes, do comércio a retalho e por grosso'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1225', N'Directores de Restauração e Hotelaria', N'1411', N'Director e gerente, de hotéis e similares'); ")
        ' This is the first of three old codes that map to 1324: 1226 here, then 1235 and 1316
        ' below. The relation is many-to-one, so conversion is one-way; the old code cannot be
        ' recovered from 1324 alone.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1226', N'Directores de Transportes, Entrepostos e Telecomunicações', N'1324', N'Directores de compras, transportes, armazenagem, distribuição e relacionados'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1227', N'Directores de Empresas de Mediação e Prestação de Serviços', N'1346', N'Director de sucursais de bancos, serviços financeiros e de seguros'); ")
        ' Together with old 1317 and 1318 further down, three old codes end at 1219. All three
        ' rows spell the new name identically, without a trailing space. 1219 has no row as an old
        ' code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1228', N'Directores de Empresas de Serviços Pessoais, Limpeza e Similares', N'1219', N'Outros directores de serviços de negócios e de administração'); ")
        ' Old 1229 and old 1319 both become 1439, and both rows carry the same trailing-space
        ' name. 1439 is not listed as an old code, so the conversion ends in one step.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1229', N'Directores de Produção, Exploração e Similares Não Classificados em Outra Parte', N'1439', N'Director e gerente de outros serviços, n.e. '); ")
        ' Old 1231 through 1237 map to 1211, 1212, 1221, 1222, 1324, 1330 and 1223. The offset
        ' differs from row to row, and 1235 even jumps to the 13xx range. No shift of digits
        ' reproduces this run, so every code has to come from its own row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1231', N'Directores de Serviços Administrativos e Financeiros', N'1211', N'Director financeiro'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1232', N'Directores de Recursos Humanos e Relações de Trabalho', N'1212', N'Director de recursos humanos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1233', N'Directores de Vendas e Comercialização', N'1221', N'Directores de vendas e marketing'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1234', N'Directores de Publicidade e Relações Públicas', N'1222', N'Directores de publicidade e de relações públicas '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1235', N'Directores de Compras e Distribuição', N'1324', N'Directores de compras, transportes, armazenagem, distribuição e relacionados'); ")
        ' New 1330 is reached only from this row. No other old code maps to it, and it has no
        ' CodProfAntigo row, so a record converted here neither shares its code nor drifts
        ' further.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1236', N'Directores de Serviços Informáticos', N'1330', N'Directores dos serviços das tecnologias da informação e comunicação (TIC)'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1237', N'Directores de Serviços de Investigação e Desenvolvimento', N'1223', N'Directores de investigação e desenvolvimento'); ")
        ' Old 1311 maps to new 1311, and old 1221 maps there too. After conversion, a record that
        ' started as 1221 and one that started as 1311 hold the same value. Where the old code
        ' still matters later, it has to be kept somewhere else before the update.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1311', N'Directores e Gerentes da Agricultura, Silvicultura e da Pesca', N'1311', N'Directores de produção na agricultura, produção animal e floresta'); ")
        ' Most 131x rows repeat the targets of the 122x rows. 1311 and 1221 give 1311, 1312 and
        ' 1222 give 1321, 1313 and 1223 give 1323, 1314 and 1224 give 1420, 1316 and 1226 give
        ' 1324, 1318 and 1228 give 1219, and 1319 and 1229 give 1439. Two rows part from their
        ' 122x counterparts: 1315 gives 1412 where 1225 gives 1411, and 1317 gives 1219 where 1227
        ' gives 1346. Similar old names therefore do not guarantee the same new code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1312', N'Directores e Gerentes da Produção Industrial', N'1321', N'Director das indústrias transformadoras'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1313', N'Directores e Gerentes da Construção Civil', N'1323', N'Director das indústrias de construção e de engenharia civil'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1314', N'Directores e Gerentes do Comércio Grossista e Retalhista', N'1420', N'Directores e gerentes, do comércio a retalho e por grosso'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1315', N'Directores e Gerentes de Restauração e Hotelaria', N'1412', N'Director e gerente de restauração (restaurantes e similares)'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1316', N'Directores e Gerentes de Transportes e Telecomunicações', N'1324', N'Directores de compras, transportes, armazenagem, distribuição e relacionados'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1317', N'Directores e Gerentes de Empresas de Mediação e Prestação de Serviços', N'1219', N'Outros directores de serviços de negócios e de administração'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1318', N'Directores e Gerentes de Empresas de Serviços Pessoais, de Limpeza e Similares', N'1219', N'Outros directores de serviços de negócios e de administração'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'1319', N'Directores e Gerentes de Pequenas Empresas Não Classificados em Outra Parte', N'1439', N'Director e gerente de outros serviços, n.e. '); ")
        ' Codes that keep their value, like 2111 here, still need a row. A lookup finds only
        ' values listed in CodProfAntigo, whether or not the value changes.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2111', N'Físicos e Astrónomos', N'2111', N'Físicos e astrónomos'); ")
        ' Self-mapped rows like this one are fixed points. Looking the result up again returns the
        ' same code, so extra passes leave these records unchanged, unlike the chained codes noted
        ' elsewhere in the rows.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2112', N'Meteorologistas', N'2112', N'Meteorologista'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2113', N'Químicos', N'2113', N'Químico '); ")
        ' Old 2114 and old 2115 both map to new 2114, so this row keeps its value while another
        ' old code joins it.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2114', N'Geólogos e Geofísicos', N'2114', N'Geólogos, geofísicos e oceanógrafos '); ")
        ' Old 2115 becomes 2114, and 2114 maps to itself, so a record from 2115 settles at 2114
        ' however often it is looked up. Old 2121 and 2122 below behave differently: their target
        ' 2120 finds no row at all on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2115', N'Oceanógrafos', N'2114', N'Geólogos, geofísicos e oceanógrafos '); ")
        ' Old 2121 and old 2122 both map to 2120. Neither old value is kept, and 2120 itself is
        ' not listed as an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2121', N'Matemáticos e Especialistas Similares', N'2120', N'Matemáticos, actuários, estaticistas e demógrafos'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2122', N'Estaticistas', N'2120', N'Matemáticos, actuários, estaticistas e demógrafos'); ")
        ' Old 2131 becomes 2519, while new 2131 is what old 2211 and 2212 become in the next
        ' batch. A record from 2211 therefore reads 2131 after one lookup and 2519 after two. 2519
        ' has no old-code row, so the drift stops there.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2131', N'Analistas de Sistemas e Outros Especialistas de Informática', N'2519', N'Outros analistas e programadores, de software e aplicações'); ")
        ' The last statement of each batch has no trailing "; ". When rows are moved into or out
        ' of a batch, keep exactly one separator between consecutive statements so the text stays
        ' a list of separate INSERTs.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2141', N'Arquitectos e Urbanistas', N'2162', N'Arquitecto paisagista') ")
        ' This sends the 40 rows above, old codes 0110 to 2141, in one call as one SQL text. The
        ' fixed column list alone is 117 characters per row, so about 4,680 characters per batch
        ' before any values. The drop and the create use the two-argument form of ExecuteSQL.
        ' Every insert batch passes 6000 as the third argument, and the nine batch calls keep that
        ' value the same. If a statement fails and the error reaches this method, the later
        ' batches never run and the table keeps only the rows inserted so far. Running the method
        ' again clears that state through the drop at the start.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)
        ' A fresh builder starts the next batch. Without it, the next ExecuteSQL would send the 40
        ' rows already inserted again along with the new ones. Since the table has no key, nothing
        ' would reject the repeats: old 0110 would then appear twice, and a join on it would
        ' return two rows.
        sqlinsert = New System.Text.StringBuilder

        ' Second batch, old codes 2142 to 2471, 40 rows like the first. The batch boundaries
        ' follow the ascending order of old codes, so a new row belongs in the batch whose range
        ' covers its code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2142', N'Engenheiros Civis e Engenheiros Técnicos Civis', N'2142', N'Engenheiros civis'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2143', N'Engenheiros Electrotécnicos e Engenheiros Técnicos Electrotécnicos', N'2151', N'Engenheiro electrotécnico'); ")
        ' Old 2145 becomes 2144, a value with no CodProfAntigo row. A record converted to 2144
        ' therefore finds nothing if it is looked up again.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2145', N'Engenheiros Mecânicos e Engenheiros Técnicos Mecânicos', N'2144', N'Engenheiro mecânico'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2146', N'Engenheiros Químicos e Engenheiros Técnicos Químicos', N'2145', N'Engenheiro químico '); ")
        ' Old 2145, 2146 and 2147 each shift down by one: 2147 becomes 2146, 2146 becomes 2145,
        ' and 2145 becomes 2144. Repeated lookups would walk a 2147 record through 2146 and 2145
        ' to 2144 in three passes, after which no row matches. A single lookup per record keeps
        ' each at the code its own row gives.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2147', N'Engenheiros de Minas, Metalúrgicos e Engenheiros Técnicos de Minas e Similares', N'2146', N'Engenheiros de minas, metalurgia e relacionados'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2148', N'Engenheiros Geógrafos e Hidrógrafos', N'2165', N'Cartógrafo, agrimensor, topógrafo e similares'); ")
        ' Old 2211 becomes 2131, and this row sits inside a long run. Old 3241 becomes 2230, old
        ' 2230 becomes 2221, old 2221 becomes 2211, this row sends 2211 to 2131, and old 2131
        ' sends that to 2519. Five repeated lookups would move a record starting at 3241 five
        ' times. Only the first result, 2230, is the code its own row assigns.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2211', N'Biológos e Especialistas Similares', N'2131', N'Biólogos, botânicos, zoólogos e especialistas relacionados'); ")
        ' Old 2212 joins 2211 at 2131 with identical new name text. After conversion the two
        ' records can no longer be told apart by code or by name.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2212', N'Farmacologistas, Patologistas e Outros Especialistas das Ciências da Vida', N'2131', N'Biólogos, botânicos, zoólogos e especialistas relacionados'); ")
        ' New 2132 is not an old code anywhere in the rows, so a repeated lookup on a record
        ' converted here finds no row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2213', N'Engenheiros Agrónomos e Engenheiros Técnicos Agrários', N'2132', N'Engenheiros agrónomos, florestais e consultores das pescas '); ")
        ' Old 2221 becomes 2211, which as an old code becomes 2131 and then 2519. The value 2211
        ' thus names general medical doctors on the new side and life-science specialists on the
        ' old side.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2221', N'Médicos', N'2211', N'Médicos generalistas'); ")
        ' New 2261, 2250 and 2262, the targets of old 2222, 2223 and 2224, have no old-code rows.
        ' A repeated lookup finds no row for any of them, so these three conversions cannot drift.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2222', N'Médicos Dentistas', N'2261', N'Médicos dentistas e estomatologistas'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2223', N'Veterinários', N'2250', N'Veterinário '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2224', N'Farmacêuticos', N'2262', N'Farmacêutico '); ")
        ' Old 2230 becomes new 2221, while new 2230 is what old 3241 becomes in the next batch.
        ' This is another value that reads differently in each column.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2230', N'Enfermeiros', N'2221', N'Enfermeiros e enfermeiros especialistas (excepto em saúde materna e obstétrica)'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2310', N'Docentes do Ensino Universitário e de Estabelecimentos de Ensino Superior', N'2310', N'Professor dos ensinos universitário e superior'); ")
        ' New 23xx codes come from two old ranges. Old 2310 and 2320 are here. Old 3310 to 3391 in
        ' the next batch map to 2341, 2342, 2352 and 2359. Grouping converted records by the old
        ' first digit would split records that now share the 23 prefix.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2320', N'Docentes do Ensino Básico (2º e 3º ciclos) e Secundário', N'2330', N'Professor dos ensinos básico (2º e 3º ciclos) e secundário'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2351', N'Outros Especialistas do Ensino', N'2351', N'Especialista em métodos de ensino '); ")
        ' Old 2352 joins 2351, and 2351 maps to itself. Old 3331 becomes 2352 and old 3422 becomes
        ' 3331. A record from 3422 would therefore pass through 3331 and 2352 and settle at 2351
        ' if it were looked up again and again.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2352', N'Inspectores de Educação', N'2351', N'Especialista em métodos de ensino '); ")
        ' 2359 keeps its value and also receives old 3391. After conversion it holds records from
        ' two old codes, and both rows give the same trailing-space name.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2359', N'Outros Docentes do Ensino Superior, Básico, Secundário e Similares Não Classificados em Outra Parte', N'2359', N'Outros especialistas do ensino, n.e. '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2411', N'Contabilistas', N'2411', N'Contabilista, auditor, revisor oficial de contas e similares '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2412', N'Especialistas em Assuntos de Pessoal e Informação Profissional', N'2424', N'Especialista em formação e desenvolvimento de recursos humanos'); ")
        ' Old 2419 becomes 2422, and old 2422 a few rows down becomes 2612. Looked up twice, a
        ' record from 2419 would land at 2612, the magistrate code, instead of 2422.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2419', N'Especialistas de Profissões Administrativas e Comerciais Não Classificados em Outra Parte', N'2422', N'Especialista em políticas da administração'); ")
        ' This new name ends in two spaces rather than one, so it differs in length from otherwise
        ' similar names.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2421', N'Advogados e Consultores Jurídicos', N'2611', N'Advogados e solicitadores  '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2422', N'Magistrados Judiciais', N'2612', N'Magistrado (Judicial e do Ministério Público)'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2429', N'Advogados, Magistrados e Outros Juristas Não Classificados em Outra Parte', N'2619', N'Outros especialistas em assuntos jurídicos'); ")
        ' From old 2421 through 2455 every new code begins with 26, and no old code begins with
        ' 26. A repeated lookup on any of these converted values finds no row, so this whole group
        ' converts in one step and cannot chain.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2431', N'Arquivistas e Conservadores de Museus', N'2621', N'Arquivistas e curadores de museus'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2432', N'Bibliotecários e Documentalistas', N'2622', N'Bibliotecários e outros especialistas de informação relacionados'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2441', N'Economistas', N'2631', N'Economista '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2442', N'Sociólogos, Antropólogos e Similares', N'2632', N'Sociólogos, antropólogos e especialistas relacionados'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2443', N'Historiadores e Especialistas das Ciências Políticas', N'2633', N'Filósofos, historiadores e especialistas de ciências políticas '); ")
        ' Old 2444 and 2445 become 2643 and 2634, so the order of the old codes is reversed in the
        ' new ones. Sorting converted records by new code does not keep the old ordering.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2444', N'Filólogos, Tradutores e Intérpretes', N'2643', N'Filólogos, tradutores, intérpretes e outros linguistas '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2445', N'Psicólogos', N'2634', N'Psicólogo '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2446', N'Especialistas do Trabalho Social', N'2635', N'Especialista do trabalho social '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2451', N'Escritores, Jornalistas e Similares', N'2641', N'Autor e escritor '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2452', N'Escultores, Pintores e Outros Artistas Similares', N'2651', N'Artistas de artes visuais (plásticas)'); ")
        ' Old 2453 and old 3473 both become 2652, and both rows carry the same new name with one
        ' trailing space.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2453', N'Compositores, Músicos e Cantores', N'2652', N'Compositores, músicos e cantores '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2454', N'Coreógrafos e Bailarinos', N'2653', N'Bailarinos e coreógrafos '); ")
        ' This new name is about 100 characters long, well inside the 255 that NomeProfNovo
        ' allows.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2455', N'Actores, Encenadores e Realizadores', N'2654', N'Realizadores, encenadores, produtores e directores relacionados, de cinema, teatro, televisão e rádio'); ")
        ' Old code 2460 becomes new 3413, while old 3413, the first row of the next batch, becomes
        ' new 3334. So the same four characters name one occupation in CodProfNovo and a different
        ' one in CodProfAntigo. A conversion must map each stored code exactly once. If a record
        ' already holding the converted 3413 were looked up again by CodProfAntigo, it would move
        ' on to 3334. The code value cannot tell a converted record from an unconverted one, so
        ' any step that rewrites codes in place needs some other way to know which records it has
        ' already done.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2460', N'Ministros de Culto e Membros de Ordens Religiosas', N'3413', N'Membro de ordem religiosa e técnicos de apoio religioso'); ")
        ' Old 2471 becomes 3359, with the same code and identical name text as old 3449 in the
        ' fourth batch, so two old codes merge there. This row ends the batch, so it has no
        ' trailing separator.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'2471', N'Técnicos da Administração Pública Não Classificados em Outra Parte', N'3359', N'Outros agentes de nível intermédio da Administração Pública, para aplicação da lei e similares') ")
        ' This call sends rows 2142 to 2471. By the time it runs the first batch's rows are
        ' already in the table. If it raises an error, rows for old codes up to 2141 stay, and
        ' nothing from the later batches is inserted.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)
        sqlinsert = New System.Text.StringBuilder

        ' Third batch, old codes 3111 to 3412. Old codes beginning with 3 include several whose
        ' new codes begin with 2, 4 or 7, such as 3121, 3414 and 3115.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3111', N'Técnicos de Ciências Físico--Químicas', N'3111', N'Técnicos das ciências físicas e químicas'); ")
        ' 3112 keeps its value and also receives old 3151 below. Old 3133 reaches it only by
        ' chaining: 3133 becomes 3211, 3211 becomes 3141, 3141 becomes 3151, and 3151 becomes
        ' 3112, which maps to itself. Four repeated lookups would move a 3133 record all the way
        ' here.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3112', N'Técnicos de Engenharia Civil', N'3112', N'Técnico de engenharia civil '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3113', N'Técnicos de Electricidade', N'3113', N'Técnico de electricidade'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3114', N'Técnicos de Electrónica e Telecomunicações', N'3114', N'Técnico de electrónica '); ")
        ' Old 3115 jumps to 7311, which as an old code maps to itself, so further lookups leave it
        ' there. Old 7311 also keeps 7311, so the two old codes share it afterward.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3115', N'Técnicos de Relojoaria', N'7311', N'Trabalhador qualificado do fabrico e reparação de instrumentos de precisão'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3116', N'Técnicos Intermédios de Química Industrial', N'3116', N'Técnico de química industrial'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3118', N'Desenhadores e Trabalhadores Similares', N'3118', N'Desenhadores e técnicos afins'); ")
        ' The old name here is about 125 characters long, still inside the 255 of NomeProfAntigo.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3119', N'Técnicos de Investigação Física e Química, do Fabrico Industrial e Trabalhadores Similares, Não Classificados em Outra Parte', N'3119', N'Outros técnicos das ciências físicas e de engenharia '); ")
        ' The first digit can change across the mapping: old 3121 becomes new 2512. The group of a
        ' new code therefore cannot be worked out from the old code's leading digit; this row is
        ' the only source of the new code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3121', N'Programadores de Informática e Trabalhadores Similares', N'2512', N'Programador de software'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3122', N'Operadores de Informática', N'3511', N'Técnico operador das tecnologias de informação e comunicação (TIC) '); ")
        ' Old 3123 becomes 3139, the code old 8172 also reaches. On repeated lookups, old 8141 and
        ' old 8231 arrive here too, because they chain into 8172.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3123', N'Técnicos de Robots Industriais', N'3139', N'Outros técnicos de controlo de processos industriais'); ")
        ' Old 3131 becomes 3431, which as an old code becomes 3341. Old 8161 becomes 3131.
        ' Repeated lookups would therefore take 8161 to 3131, then 3431, and finally 3341, which
        ' has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3131', N'Fotógrafos e Operadores de Aparelhos de Registo de Imagem e de Som', N'3431', N'Fotógrafo'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3132', N'Operadores de Equipamento de Emissões de Rádio, TV e Telecomunicações', N'3521', N'Técnicos de emissões de rádio e televisão e de gravação audiovisual e de sistemas de comunicações via rádio '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3133', N'Técnicos de Diagnóstico e Terapêutica', N'3211', N'Técnico de equipamento de diagnóstico e terapêutico'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3141', N'Oficiais Maquinistas de Navios', N'3151', N'Oficial maquinista de navios'); ")
        ' Old 3142 becomes 3152, an old code that itself maps to 2263. A second lookup would move
        ' a deck-officer record into the health and hygiene specialist code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3142', N'Oficiais de Pilotagem', N'3152', N'Oficial de convés e piloto de navios'); ")
        ' Old 3143, 3144 and 3145 move to 3153, 3154 and 3155, none of which is an old code. Old
        ' 3141 and 3142 move onto old codes 3151 and 3152 instead. Only those first two in the run
        ' can drift further on repeated lookups.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3143', N'Pilotos de Aviões e Trabalhadores Similares', N'3153', N'Piloto de aeronaves'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3144', N'Controladores de Tráfego Aéreo', N'3154', N'Controlador de tráfego aéreo'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3145', N'Técnicos de Segurança Aérea', N'3155', N'Técnico de segurança de sistemas electrónicos aeronáuticos '); ")
        ' Old 3151 becomes 3112, a self-mapped code. This row is the last link of the 3133 chain
        ' described at the 3112 row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3151', N'Técnicos de Prevenção de Incêndios, Fiscais de Obras e Trabalhadores Similares', N'3112', N'Técnico de engenharia civil '); ")
        ' Old 3152 and old 3222 both become 2263, and the new names are identical. Old 3142 also
        ' chains into 2263 through this row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3152', N'Inspectores e Técnicos de Segurança do Trabalho, Higiene, Controlo de Qualidade e Trabalhadores Similares', N'2263', N'Especialista em higiene e saúde, ambiental e laboral'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3211', N'Técnicos das Ciências da Vida', N'3141', N'Técnico das ciências da vida (excepto ciências médicas)'); ")
        ' Old 3213 becomes 3143, which becomes 3153. Old 3228 becomes 3213, so a 3228 record would
        ' pass through 3213 and 3143 to 3153 over three repeated lookups.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3213', N'Inspectores e Técnicos Agrários e Florestais', N'3143', N'Técnico florestal (inclui cinegético)'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3222', N'Técnicos Sanitários e Trabalhadores Similares', N'2263', N'Especialista em higiene e saúde, ambiental e laboral'); ")
        ' Old 3223, 3224 and 3226 leave the 3xxx range for 2265, 2267 and 2264. Old 3225 and 3227
        ' stay in it as 3251 and 3240. Neighbouring old codes can therefore land in different
        ' major groups.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3223', N'Dietistas', N'2265', N'Dietista e nutricionista '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3224', N'Optometristas e Ópticos', N'2267', N'Optometrista e óptico oftálmico'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3225', N'Assistentes de Medicina Dentária', N'3251', N'Terapeuta e assistente dentário '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3226', N'Fisioterapeutas e Profissionais Similares', N'2264', N'Fisioterapeuta '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3227', N'Técnicos e Assistentes Veterinários', N'3240', N'Técnico e assistente de veterinários'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3228', N'Técnicos de Farmácia', N'3213', N'Técnicos e assistentes farmacêuticos '); ")
        ' The dashes in this old name are not ASCII hyphens. A search written with '-' will not
        ' match them, and how they are stored depends on the column's code page, as with the
        ' accented letters.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3229', N'Profissionais Técnicos da Medicina – à Excepção dos Enfermeiros – Não Classificados em Outra Parte', N'2269', N'Outros profissionais da saúde, n.e. '); ")
        ' Old 3232 becomes 3222, which as an old code becomes 2263. New 3222 and old 3222
        ' therefore name different occupations.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3232', N'Parteiras', N'3222', N'Parteira'); ")
        ' Old 3241 maps to new 2230, the same value as old 2230 in the previous batch, which
        ' itself maps to 2221.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3241', N'Especialistas da Medicina Tradicional', N'2230', N'Especialista em medicina tradicional e alternativa'); ")
        ' Old 3310 and old 3311 both map to new 2341. New 3311 comes from old 3411 a few rows
        ' down, so a record holding 3311 means one occupation before conversion and another after.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3310', N'Docentes do Ensino Básico, Primário e Pré-Primário', N'2341', N'Professor do ensino básico (1º ciclo) '); ")
        ' This old name uses an ordinal sign and an en dash, both outside ASCII. Old 3310 above
        ' writes Pré-Primário with a plain hyphen, so the dash characters are not consistent
        ' between neighbouring names.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3311', N'Docentes do Ensino Básico – 1º Ciclo', N'2341', N'Professor do ensino básico (1º ciclo) '); ")
        ' Old 3321 becomes 2342, and new 3321 comes from old 3412 at the end of this batch. A
        ' record from 3412 would read 3321 after one lookup and 2342 after two.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3321', N'Educadores de Infância', N'2342', N'Educador de infância '); ")
        ' Old 3331 becomes 2352, which becomes 2351 and then stays there. New 3331 comes from old
        ' 3422 in the next batch, which is how 3422 reaches 2351 on repeated lookups.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3331', N'Docentes de Educação Especial', N'2352', N'Professor do ensino especial'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3391', N'Profissionais do Ensino Não Classificados em Outra Parte', N'2359', N'Outros especialistas do ensino, n.e. '); ")
        ' Old 3411 becomes new 3311, the value that old 3311 above held before its own conversion
        ' to 2341.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3411', N'Corretores de Bolsa, Cambistas e de Outros Serviços Financeiros', N'3311', N'Corretor de bolsa, cambista e similares'); ")
        ' This row closes the batch, so it carries no trailing separator. Its target 3321 is
        ' itself an old code a few rows up.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3412', N'Agentes de Seguros', N'3321', N'Agente de seguros') ")
        ' This call sends rows 3111 to 3412. If it does not complete, lookups on old codes in that
        ' range may find no row. Rows from the first two batches stay in place either way.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)
        sqlinsert = New System.Text.StringBuilder

        ' This is the old 3413, not the new 3413 produced for old 2460 in the previous batch. A
        ' lookup on CodProfAntigo finds this row; a lookup on CodProfNovo finds the
        ' religious-order row instead. Which column a join uses decides which of the two meanings
        ' is read.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3413', N'Mediadores Oficiais', N'3334', N'Agente imobiliário e gestor de propriedades '); ")
        ' Old 3414 becomes 4221. There is no row for 4221 as an old code, since the rows go from
        ' 4215 to 4222. This result therefore has no onward link.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3414', N'Técnicos de Turismo', N'4221', N'Empregado das agências de viagens '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3415', N'Representantes Comerciais e Técnicos de Vendas', N'3322', N'Representante comercial '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3416', N'Compradores', N'3323', N'Técnico de compras'); ")
        ' The new name here ends in two spaces. Code 3315 is reached only from this row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3417', N'Avaliadores e Leiloeiros', N'3315', N'Avaliador de imóveis, seguros e outros bens  '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3421', N'Corretores de Mercadorias', N'3324', N'Corretor comercial '); ")
        ' Old 3422 becomes 3331, the start of the run 3331, 2352, 2351 described at the 3331 row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3422', N'Agentes Concessionários', N'3331', N'Despachante, transitário e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3423', N'Técnicos da Área do Emprego', N'3333', N'Técnico da área do emprego '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3429', N'Agentes Comerciais e Corretores, Não Classificados em Outra Parte', N'3339', N'Outros agentes de negócios '); ")
        ' Old 3431 becomes 3341, which has no old row. New 3431 is what old 3131 becomes, and old
        ' 3131 is what 8161 becomes, so 3431 sits in the middle of the 8161 chain.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3431', N'Profissionais de Nível Intermédio dos Serviços Administrativos', N'3341', N'Supervisor de pessoal administrativo '); ")
        ' Old 3432 becomes 3411, old 3411 becomes 3311, and old 3311 becomes 2341. Three repeated
        ' lookups would move a legal-services record into the primary-teacher code 2341.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3432', N'Profissionais de Nível Intermédio dos Serviços Jurídicos', N'3411', N'Técnico de nível intermédio dos serviços jurídicos e relacionados '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3433', N'Técnicos de Contabilidade e Trabalhadores Similares', N'3313', N'Técnicos administrativos de contabilidade'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3434', N'Profissionais de Nível Intermédio dos Serviços Estatísticos, Matemáticos e Outros', N'3314', N'Técnicos de nível intermédio, de estatística, matemática e similares'); ")
        ' Old 3441, 3442 and 3443 shift to 3351, 3352 and 3353, and old 3450 shifts to 3355. None
        ' of these new codes is an old code, so this customs and inspection group converts in one
        ' step with no onward links.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3441', N'Inspectores e Técnicos das Alfândegas e Fronteiras', N'3351', N'Inspector de alfândega e de fronteira'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3442', N'Inspectores das Finanças', N'3352', N'Agente da administração tributária '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3443', N'Inspectores da Segurança Social', N'3353', N'Agente de serviços da segurança social '); ")
        ' The old name here is about 150 characters long, still inside VARCHAR(255). This row
        ' shares 3359 and the identical new name with old 2471.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3449', N'Profissionais de Nível Intermédio da Administração Pública, das Alfândegas, dos Impostos e Trabalhadores Similares Não Classificados em Outra Parte', N'3359', N'Outros agentes de nível intermédio da Administração Pública, para aplicação da lei e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3450', N'Inspectores da Polícia Judiciária e Detectives', N'3355', N'Inspector e detective da polícia'); ")
        ' Old 3471 to 3474 leave the 3xxx range for 2163, 2656, 2652 and 2659. Old 3475 and 3476
        ' stay in it as 3421 and 3435.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3471', N'Decoradores e Desenhadores Modelistas de Produtos Industriais e Comerciais', N'2163', N'Designers de produto, têxteis, moda e de interiores '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3472', N'Locutores e Apresentadores de Rádio, de Televisão e de Espectáculos', N'2656', N'Locutor e apresentador, de rádio, de televisão e de outros meios de comunicação'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3473', N'Músicos, Cantores e Bailarinos de Espectáculos de Variedades e Artistas Similares', N'2652', N'Compositores, músicos e cantores '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3474', N'Artistas de Circo', N'2659', N'Outros artistas e intérpretes criativos das artes do espectáculo'); ")
        ' Old 3475 becomes 3421, an old code that becomes 3324. Looked up twice, an athlete record
        ' would land in the commercial broker code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3475', N'Atletas, Desportistas e Trabalhadores Similares', N'3421', N'Atletas e desportistas de competição '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'3476', N'Toureiros, Cavaleiros Tauromáquicos e outros Profissionais Similares', N'3435', N'Outros técnicos de nível intermédio das actividades culturais e artísticas'); ")
        ' Old 4111 and 4112 both become 4131. Old 4131 becomes 4321, so a second lookup would send
        ' both on to 4321, the code old 5121 reaches in one step.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4111', N'Dactilógrafos', N'4131', N'Dactilógrafo e operador de processamento de texto'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4112', N'Operadores de Equipamento de Teleinformação e Trabalhadores Similares', N'4131', N'Dactilógrafo e operador de processamento de texto'); ")
        ' Old 4113 becomes 4132, and old 4132 becomes 4322, so this record also drifts if it is
        ' looked up twice.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4113', N'Operadores de Registo de Dados', N'4132', N'Operador de registo de dados'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4115', N'Secretários', N'4120', N'Técnico de secretariado'); ")
        ' Old 4121 and 4122 become 4311 and 4312, neither of which is an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4121', N'Empregados Administrativos de Contabilidade e Trabalhadores Similares', N'4311', N'Operador de contabilidade e escrituração comercial'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4122', N'Empregados Administrativos dos Serviços Financeiros e Trabalhadores Similares', N'4312', N'Operador dos serviços de estatística, financeiros e seguros'); ")
        ' Old 4131 becomes 4321, which old 5121 in the next batch also reaches. 4321 has no old
        ' row, so both conversions end there.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4131', N'Empregados de Aprovisionamento e Armazém', N'4321', N'Empregados de aprovisionamento e armazém '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4132', N'Empregados do Planeamento e Apoio à Produção', N'4322', N'Empregado de serviços de apoio à produção'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4133', N'Empregados dos Serviços de Transportes', N'4323', N'Empregado de controlo de registo dos serviços de transporte'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4141', N'Empregados de Biblioteca e Classificadores Arquivistas', N'4411', N'Empregado de biblioteca '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4142', N'Carteiros e Trabalhadores Similares', N'4412', N'Carteiro e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4143', N'Codificadores, Revisores de Provas e Similares', N'4413', N'Codificador, revisor de provas e similares'); ")
        ' Old 4190 becomes 4419, which has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4190', N'Outros Empregados de Escritório Não Classificados em Outra Parte', N'4419', N'Outro pessoal de apoio de tipo administrativo, n.e. '); ")
        ' Old 4211 becomes new 5230, the same target as old 5220 in the next batch. New 4211 comes
        ' from old 4212 in the next row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4211', N'Caixas e Bilheteiros', N'5230', N'Operadores de caixa e venda de bilhetes'); ")
        ' Old 4212 becomes 4211, old 4211 becomes 5230, and old 5230 (next batch) becomes 5211.
        ' Applying the table once gives 4211; twice gives 5230; three times gives 5211. This is
        ' the longest chain of this kind in the rows, and it shows why each stored record may pass
        ' through the mapping only once.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4212', N'Caixas de Estabelecimentos Bancários', N'4211', N'Caixa bancário e similar'); ")
        ' Old 4213 becomes 4212, which becomes 4211, then 5230, then 5211. The next batch adds
        ' 4214 and 4215, which extend this run further back.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4213', N'Empregados da Banca de Casinos e Similares', N'4212', N'Empregado de banca nos casinos e outros empregados de apostas') ")
        ' This call sends old 3413 to 4213. Old 4211 in this batch points at 5230, but old 5230
        ' only arrives with the next batch. Until that batch runs, a lookup on 5230 finds no row.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)
        sqlinsert = New System.Text.StringBuilder

        ' Old 4214 becomes 4213, which extends the 4212 run back by one step.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4214', N'Penhoristas e Trabalhadores Similares', N'4213', N'Penhorista e prestamista '); ")
        ' Old 4215 becomes 4214. Repeated lookups would take it through 4214, 4213, 4212, 4211,
        ' 5230 and 5211, six moves before no row matches. Only the first, 4214, is the code this
        ' row assigns.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4215', N'Cobradores e Trabalhadores Similares', N'4214', N'Cobrador de facturas e similares'); ")
        ' Old 4222 becomes 4229, which has no old row, so this conversion ends in one step.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4222', N'Recepcionistas e Trabalhadores Similares', N'4229', N'Outro pessoal de recepção e de informação a clientes '); ")
        ' 4223 maps to itself, so it is a fixed point.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'4223', N'Operadores de Exploração de Telecomunicações e Telefonistas', N'4223', N'Operador de central telefónica'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5111', N'Assistentes, Comissários e Trabalhadores Similares', N'5111', N'Assistentes de viagem e comissários '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5112', N'Cobradores, Revisores de Bilhetes e Trabalhadores Similares dos Transportes', N'5112', N'Fiscal e cobrador de transportes públicos'); ")
        ' The old name writes Guias-Intérpretes with a hyphen, and the new one writes Guia
        ' intérprete with a space and two trailing spaces. The names differ in more than case, so
        ' they cannot be matched as text.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5113', N'Guias-Intérpretes e Trabalhadores Similares', N'5113', N'Guia intérprete  '); ")
        ' Old 5121 leaves the 5xxx range for 4321 and joins old 4131 there.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5121', N'Ecónomos, Governantas e Trabalhadores Similares', N'4321', N'Empregados de aprovisionamento e armazém '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5122', N'Cozinheiros e Trabalhadores Similares', N'5120', N'Cozinheiro '); ")
        ' Old 5123 becomes 5131, and old 5131 on the next row becomes 5311. A waiter record looked
        ' up twice would land in the childcare code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5123', N'Empregados de Mesa e Trabalhadores Similares', N'5131', N'Empregado de mesa '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5131', N'Vigilantes de Crianças', N'5311', N'Auxiliar de cuidados de crianças'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5132', N'Assistentes Dentários e Trabalhadores Similares', N'5321', N'Auxiliar de saúde'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5133', N'Ajudantes Familiares', N'5322', N'Ajudante familiar'); ")
        ' Old 5139 becomes 5329, and old 5132 and 5133 become 5321 and 5322. None of these new
        ' codes is an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5139', N'Vigilantes, Assistentes Médicos e Trabalhadores Similares Não Classificados em Outra Parte', N'5329', N'Outros trabalhadores dos cuidados pessoais e similares nos serviços de saúde'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5141', N'Cabeleireiros, Esteticistas, Massagistas e Trabalhadores Similares', N'5141', N'Cabeleireiro e barbeiro'); ")
        ' Old 5143 becomes 5163, and old 5163 becomes 5413. A second lookup would move a
        ' funeral-agent record into the prison-guard code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5143', N'Agentes Funerários e Trabalhadores Similares', N'5163', N'Agentes funerários e embalsamadores'); ")
        ' Old 5149 becomes 5169, while old 5169 a few rows down becomes 5419. Applying the table
        ' twice would take 5149 to 5419.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5149', N'Trabalhadores dos Serviços Directos e Particulares Não Classificados em Outra Parte', N'5169', N'Outros trabalhadores dos serviços pessoais, n.e.'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5151', N'Astrólogos e Trabalhadores Similares', N'5161', N'Astrólogos, adivinhadores e similares'); ")
        ' Old 5161 becomes 5411, and new 5161 comes from old 5151 in the row above. Applied twice,
        ' the table would take 5151 to 5411.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5161', N'Bombeiros', N'5411', N'Bombeiro'); ")
        ' The new name here has two spaces after the first comma. Spaces inside a string, unlike
        ' trailing ones, count in SQL Server comparisons, so this text matches only a copy that
        ' has the same doubled space.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5162', N'Agentes de Polícia', N'5412', N'Agentes da PSP,  Polícia Marítima, Polícia Municipal, sargentos e guardas da GNR'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5163', N'Guardas dos Serviços Prisionais', N'5413', N'Guarda dos serviços prisionais '); ")
        ' Old 5169 becomes 5419. New 5169 is the target of old 5149, which is how two lookups take
        ' 5149 to 5419.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5169', N'Pessoal dos Serviços de Protecção e Segurança Não Classificados em Outra Parte', N'5419', N'Outro pessoal dos serviços de protecção e segurança '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5210', N'Manequins e Outros Modelos', N'5241', N'Manequim e outros modelos '); ")
        ' Old 5220 becomes 5230, and old 5230 on the next row becomes 5211. This record drifts on
        ' a second lookup in the same way as old 4211.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5220', N'Vendedores e Demonstradores', N'5230', N'Operadores de caixa e venda de bilhetes'); ")
        ' Old 5230 is the new code for old 4211 and old 5220, and as an old code it maps on to
        ' 5211.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'5230', N'Vendedores de Quiosque e de Mercados', N'5211', N'Vendedor em quiosque e em mercados  '); ")
        ' Old 6111 through 6130 all keep their values, in eight self-mapped rows, so these farming
        ' records are fixed points. The old names of 6111 and 6112 contain en dashes, which are
        ' stored as the column's code page allows.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6111', N'Agricultores – Produção de Cereais e Vegetais', N'6111', N'Agricultor e trabalhador qualificado de cereais e outras culturas extensivas'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6112', N'Arboricultores – Árvores e Arbustos', N'6112', N'Agricultor e trabalhador qualificado de culturas de árvores e arbustos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6113', N'Floricultores, Horticultores e Viveiristas', N'6113', N'Agricultor e trabalhador qualificado, da horticultura, floricultura, de viveiros e jardins '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6121', N'Criadores de Animais e Produtores de Leite', N'6121', N'Produtores e trabalhadores qualificados na produção animal de carne e de leite '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6122', N'Produtores de Aves', N'6122', N'Avicultor e trabalhador qualificado da avicultura '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6123', N'Apicultores', N'6123', N'Apicultor e sericicultor'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6129', N'Criadores e Trabalhadores Qualificados do Tratamento de Animais Não Classificados em Outra Parte', N'6129', N'Outros produtores e trabalhadores qualificados da criação animal'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6130', N'Agricultores e Trabalhadores Qualificados da Policultura, Criação e Tratamento de Animais', N'6130', N'Agricultor e trabalhador qualificado da agricultura e produção animal combinadas, orientados para o mercado '); ")
        ' Old 6141 and 6142 both become 6210. Old 6210, at the end of this batch, becomes 6330, so
        ' a second lookup would move both forestry records into the subsistence code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6141', N'Trabalhadores Florestais', N'6210', N'Trabalhadores qualificados da floresta e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6142', N'Carvoeiros e Trabalhadores Similares', N'6210', N'Trabalhadores qualificados da floresta e similares'); ")
        ' Old 6151, 6152 and 6153 become 6221, 6222 and 6223, none of which is an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6151', N'Aquacultores', N'6221', N'Aquicultores (aquacultores) e trabalhadores qualificados da aquicultura '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6152', N'Trabalhadores da Pesca – Pesca Local e Costeira', N'6222', N'Pescadores e trabalhadores qualificados da pesca em águas costeiras e interiores'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6153', N'Trabalhadores da Pesca – Pesca do Largo', N'6223', N'Pescadores e trabalhadores qualificados da pesca do largo (alto mar)'); ")
        ' Old 6210 becomes 6330, which has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'6210', N'Agricultores e pescadores – Agricultura e Pesca de Subsistência', N'6330', N'Agricultor e criador de animais de produção combinada, de subsistência '); ")
        ' Old 7111 becomes new 8111, while old 8111 in a later batch becomes new 3121. The value
        ' 8111 names one occupation in CodProfNovo and another in CodProfAntigo.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7111', N'Mineiros, Trabalhadores de Pedreiras e Trabalhadores Similares', N'8111', N'Mineiros e trabalhadores das pedreiras') ")
        ' This call sends rows 4214 to 7111. Its last row sends 7111 to 8111, while old 8111 only
        ' arrives two batches later.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)
        sqlinsert = New System.Text.StringBuilder

        ' Old 7112 becomes 7542. Several old codes reach 7542 only through repeated lookups: 7122
        ' becomes 7112, 7132 becomes 7122, 7142 becomes 7132, and 9313 becomes 7132. A 9313 record
        ' would pass through 7132, 7122 and 7112 to 7542 in four lookups.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7112', N'Carregadores de Fogo', N'7542', N'Carregador de fogo e dinamitador '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7113', N'Canteiros e Polidores de Pedra', N'7113', N'Trabalhadores da pedra, canteiros e similares '); ")
        ' Old 7114 becomes 7549, the same code as old 7451. Old 7123 becomes 7114, 7133 becomes
        ' 7123, and 7143 becomes 7133. A 7143 record would therefore drift through 7133, 7123 and
        ' 7114 to 7549.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7114', N'Salineiros', N'7549', N'Trabalhador de outros ofícios, n.e.'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7122', N'Pedreiros e Calceteiros', N'7112', N'Pedreiro, calceteiro e assentador de refractários '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7123', N'Trabalhadores da Construção Civil e Obras Públicas – Betão Armado', N'7114', N'Trabalhadores de betão armado e similares'); ")
        ' Old 7124 becomes 7115, which has no old row. Old 7134 becomes 7124, so it would reach
        ' 7115 on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7124', N'Carpinteiros', N'7115', N'Carpinteiros e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7129', N'Trabalhadores da Construção Civil e Obras Públicas Não Classificados em Outra Parte', N'7119', N'Outros trabalhadores qualificados da construção das estruturas básicas e similares'); ")
        ' From 7131 to 7136 and from 7141 to 7143, each old code drops by ten: 7131 becomes 7121,
        ' and 7143 becomes 7133. Old 7123 and 7124 drop by nine instead. Because the offsets are
        ' small, new values such as 7122, 7123, 7124 and 7131 to 7133 are also old codes with
        ' other meanings.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7131', N'Telhadores', N'7121', N'Colocador de telhados e de coberturas '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7132', N'Assentadores de Revestimentos e Ladrilhadores', N'7122', N'Assentadores de revestimentos e ladrilhadores'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7133', N'Estucadores', N'7123', N'Estucador'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7134', N'Montadores de Isolamentos', N'7124', N'Trabalhador qualificado em isolamentos acústicos e térmicos'); ")
        ' Old 7135 and 7136 become 7125 and 7126, neither of which is an old code, so they end in
        ' one step.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7135', N'Vidraceiros', N'7125', N'Vidraceiro '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7136', N'Canalizadores', N'7126', N'Canalizador e montador de tubagens'); ")
        ' Old 7137 leaves the 71xx range for 7411, which as an old code becomes 7511. Two lookups
        ' would move an electrician record into the meat-preparer code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7137', N'Electricistas da Construção Civil e Trabalhadores Similares', N'7411', N'Electricista de construções e similares '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7141', N'Pintores da Construção Civil e Colocadores de Revestimentos', N'7131', N'Pintores de construções e trabalhadores similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7142', N'Pintores de Superfícies Metálicas, Plastificadores e Envernizadores', N'7132', N'Pintores à pistola e envernizadores'); ")
        ' Old 7143 becomes 7133, the start of the run 7133, 7123, 7114, 7549 described at the 7114
        ' row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7143', N'Limpadores de Fachadas e Limpa-Chaminés', N'7133', N'Limpadores de fachadas e de outras estruturas de edifícios'); ")
        ' Old 7211, 7212 and 7213 keep their values and are fixed points.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7211', N'Fundidores – Moldadores e Macheiros', N'7211', N'Operador de fundição'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7212', N'Soldadores e Maçariqueiros', N'7212', N'Soldadores e trabalhadores de corte a oxi-gás'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7213', N'Caldeireiros, Latoeiros e Bate-Chapas', N'7213', N'Trabalhadores de chapas metálicas'); ")
        ' Old 7214 and old 7215 both end at new 7215. A record at 7215 after conversion may have
        ' started as either one.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7214', N'Montadores de Estruturas Metálicas e Trabalhadores Similares', N'7215', N'Armador e montador de cabos metálicos'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7215', N'Montadores de Cabos', N'7215', N'Armador e montador de cabos metálicos'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7216', N'Mergulhadores', N'7541', N'Mergulhador '); ")
        ' Old 7221 to 7224 and 7231 to 7233 keep their values. New 7223 also receives old 8211 in
        ' a later batch, and old 8281 chains into it through 8211.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7221', N'Forjadores, Estampadores e Operadores de Prensas de Forjar', N'7221', N'Forjadores, ferreiros, operadores de prensas de forjar, estampadores e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7222', N'Serralheiros Mecânicos e Trabalhadores Similares', N'7222', N'Serralheiro de moldes, cunhos, cortantes e similares '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7223', N'Afinadores – Operadores de Máquinas Ferramentas', N'7223', N'Reguladores e operadores de máquinas-ferramentas para trabalhar metais'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7224', N'Polidores de Metais e Afiadores de Ferramentas', N'7224', N'Rectificador de rodas, polidor e afiador de metais '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7231', N'Mecânicos e Ajustadores de Veículos a Motor', N'7231', N'Mecânico e reparador de veículos automóveis'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7232', N'Mecânicos de Motores de Avião', N'7232', N'Técnico de manutenção e reparação de motores de avião '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7233', N'Mecânicos e Ajustadores de Máquinas Industriais e Trabalhadores Similares', N'7233', N'Mecânico e reparador, de máquinas agrícolas e industriais '); ")
        ' Old 7241 becomes 7412, and old 7412 becomes 7512. A second lookup would turn an
        ' electromechanic record into a baker.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7241', N'Electromecânicos e Electricistas', N'7412', N'Electromecânico, electricista e instalador de máquinas e equipamentos eléctricos '); ")
        ' Old 7242 and old 7243 on the next row both become 7421 with identical names. Old 7421
        ' becomes 7521, so both records would drift on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7242', N'Montadores e Reparadores de Aparelhagem Electrónica', N'7421', N'Mecânico e reparador de equipamentos electrónicos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7243', N'Reparadores de Aparelhos Receptores de Rádio e TV', N'7421', N'Mecânico e reparador de equipamentos electrónicos '); ")
        ' Old 7244 becomes 7422, which becomes 7522. The new name here ends in two spaces.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7244', N'Montadores e Reparadores de Instalações Telefónicas e Telegráficas', N'7422', N'Instalador e reparador, de tecnologias de informação e comunicação  '); ")
        ' Old 7245 becomes 7413, which as an old code becomes 7513.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7245', N'Montadores e Reparadores de Linhas Eléctricas', N'7413', N'Instalador e reparador de linhas eléctricas'); ")
        ' 7311, 7312 and 7313 keep their values, and 7311 also receives old 3115.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7311', N'Mecânicos de Instrumentos de Precisão', N'7311', N'Trabalhador qualificado do fabrico e reparação de instrumentos de precisão'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7312', N'Trabalhadores do Fabrico e Reparação de Instrumentos de Música', N'7312', N'Trabalhador qualificado do fabrico e afinação de instrumentos musicais'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7313', N'Joalheiros e Lapidadores', N'7313', N'Joalheiros, ourives e trabalhadores de diamantes industriais'); ")
        ' Old 7321 becomes 7314, which has no old row. Old 7343 becomes 7321, so it would reach
        ' 7314 on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7321', N'Oleiros, Trabalhadores do Fabrico de Abrasivos e Trabalhadores Similares', N'7314', N'Oleiros e similares '); ")
        ' Old 7322 becomes 7315. Old 7341, 7346 and 8251 all become 7322, so on a second lookup
        ' all three would move on to 7315. This row ends the batch without a separator.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7322', N'Vidreiros, Moldadores, Cortadores, Polidores de Vidro e Trabalhadores Similares', N'7315', N'Sopradores, cortadores, polidores e acabadores, de vidro') ")
        ' This call sends rows 7112 to 7322. After it, the rows from 0110 to 7322 are in the
        ' table.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)
        sqlinsert = New System.Text.StringBuilder

        ' Old 7323 and 7324 both become 7316 with identical names. Old 7345 and 8252 become 7323,
        ' so a second lookup would bring those records to 7316 as well.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7323', N'Lapidadores e Gravadores de Vidro e Cerâmica', N'7316', N'Lapidadores, gravadores e pintores-decoradores, de vidro, cerâmica e outros materiais '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7324', N'Pintores e Decoradores de Vidro, Cerâmica e Similares', N'7316', N'Lapidadores, gravadores e pintores-decoradores, de vidro, cerâmica e outros materiais '); ")
        ' NomeProfNovo here ends in a long run of trailing spaces. The identical padded text
        ' appears again for old 7424 further down. Under the default ANSI_PADDING setting, VARCHAR
        ' keeps trailing spaces as inserted, and they count toward the 255-character limit of the
        ' column. SQL Server's = comparison ignores trailing spaces, but DATALENGTH, string
        ' concatenation and .NET string comparison do not. Code that shows or compares this name
        ' should trim it first.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7331', N'Artesãos de Artigos em Madeira e Materiais Similares', N'7317', N'Artesãos de artigos em madeira, cestaria e materiais similares                                                                                                                                                                                                 '); ")
        ' Old 7332 and old 7432 both become 7318, and both rows carry the same trailing-space
        ' name.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7332', N'Artesãos de Artigos em Tecido, Couro e Materiais Similares', N'7318', N'Trabalhadores manuais de artigos têxteis, couro e materiais similares '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7341', N'Compositores e Montadores de Artes Gráficas', N'7322', N'Serígrafo e outros operadores de impressão'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7343', N'Gravadores e Fotogravadores de Artes Gráficas', N'7321', N'Operador de pré-impressão'); ")
        ' Old 7344 leaves the 7xxx range for 8132, which it shares with old 8224.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7344', N'Reveladores e Impressores em Câmara Escura', N'8132', N'Operador de máquinas para o fabrico de produtos fotográficos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7345', N'Encadernadores e Trabalhadores Similares', N'7323', N'Encadernadores e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7346', N'Serígrafos e Trabalhadores Similares', N'7322', N'Serígrafo e outros operadores de impressão'); ")
        ' Old 7411 to 7416 shift in order to 7511 to 7516, and old 7421 to 7423 shift to 7521 to
        ' 7523. None of these 75xx values is an old code, so these conversions end in one step.
        ' New 7411, 7412 and 7413 are the targets of old 7137, 7241 and 7245, which is why those
        ' three drift into 751x on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7411', N'Magarefes, Cortadores de Carnes e Trabalhadores Similares da Preparação de Carnes e Peixes', N'7511', N'Preparadores de carne, peixe e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7412', N'Padeiros, Pasteleiros e Confeiteiros', N'7512', N'Padeiros, pasteleiros e confeiteiros'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7413', N'Trabalhadores do Fabrico de Produtos Lácteos', N'7513', N'Trabalhador do fabrico de produtos lácteos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7414', N'Conserveiros de Frutas, Legumes e Similares', N'7514', N'Conserveiro de frutas, legumes e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7415', N'Provadores e Seleccionadores de Produtos Alimentares e Bebidas', N'7515', N'Provadores e classificadores, de alimentos e bebidas'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7416', N'Trabalhadores da Preparação do Tabaco', N'7516', N'Preparador e transformador, de tabaco e seus produtos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7421', N'Trabalhadores do Tratamento e Preparação de Madeiras e Cortiça', N'7521', N'Trabalhadores do tratamento da madeira e cortiça'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7422', N'Marceneiros, Carpinteiros e Trabalhadores Similares', N'7522', N'Marceneiros e similares '); ")
        ' Old 7423 and old 8240 both become 7523.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7423', N'Operadores de Máquinas para Trabalhar Madeira e Cortiça', N'7523', N'Operador de máquinas e de equipamentos para trabalhar madeira e cortiça'); ")
        ' This row has the same new code 7317 and the same padded name as old 7331 above, so two
        ' old codes land on one new code. If this text is edited, both rows must be changed alike.
        ' Otherwise the two rows for 7317 would carry different names for one code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7424', N'Cesteiros, Pinceleiros e Trabalhadores Similares.', N'7317', N'Artesãos de artigos em madeira, cestaria e materiais similares                                                                                                                                                                                                 '); ")
        ' Old 7431 becomes 8151, old 8151 becomes 8131, and old 8131 becomes 8181. A textile-fibre
        ' record looked up three times would end in the glass and ceramics code 8181.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7431', N'Preparadores de Fibras', N'8151', N'Operador de máquinas para preparar, fiar e bobinar, fibras têxteis '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7432', N'Tecelões de Teares Manuais e Trabalhadores Similares', N'7318', N'Trabalhadores manuais de artigos têxteis, couro e materiais similares '); ")
        ' Old 7433 and 7434 both become 7531, and the name has three trailing spaces in both rows.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7433', N'Alfaiates, Costureiros e Chapeleiros', N'7531', N'Alfaiates, costureiros, peleiros e chapeleiros   '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7434', N'Peleiros e Trabalhadores Similares', N'7531', N'Alfaiates, costureiros, peleiros e chapeleiros   '); ")
        ' Old 7435, 7436, 7437, 7441 and 7442 map in order to 7532 through 7536. None of these is
        ' an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7435', N'Riscadores e Cortadores de Moldes', N'7532', N'Riscador de moldes e cortadores, de tecido, couro e similares '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7436', N'Costureiras, Bordadores e Trabalhadores Similares', N'7533', N'Trabalhadores de costura, bordados e similares '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7437', N'Estofadores, Colchoeiros e Trabalhadores Similares', N'7534', N'Estofadores e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7441', N'Curtidores, Preparadores e Acabadores de Peles e Trabalhadores Similares', N'7535', N'Curtidores, preparadores e acabadores, de peles '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7442', N'Sapateiros, Trabalhadores de Calçado e do Couro', N'7536', N'Sapateiros e similares'); ")
        ' Old 7451 becomes 7549, the same code as old 7114 and the end of the 7143 run.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'7451', N'Trabalhadores de Artigos de Pirotecnia', N'7549', N'Trabalhador de outros ofícios, n.e.'); ")
        ' This old 8111 is unrelated to the new 8111 produced for old 7111. The same value, read
        ' from the other column, names a different occupation.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8111', N'Condutores de Máquinas de Extracção – Minas e Pedreiras', N'3121', N'Encarregado da indústria extractiva'); ")
        ' 8112 and 8113 keep their values. New 8111, just above, comes from old 7111 instead.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8112', N'Operadores de Instalações de Preparação de Minério e Rocha', N'8112', N'Operadores de instalações de processamento de minérios e rochas'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8113', N'Sondadores', N'8113', N'Perfurador de poços, sondador e similares'); ")
        ' Old 8121 keeps 8121, and 8122, 8123 and 8124 all join it, so four old codes end at 8121
        ' with identical names. Old 8223 becomes 8122 and would reach 8121 on a second lookup.
        ' 8121 then stays there.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8121', N'Operadores de Fornos de Minerais e de Fornos de Primeira Fusão de Metais', N'8121', N'Operadores de instalações de transformação de metais '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8122', N'Operadores de Fornos de Segunda Fusão de Metais, Vazadores de Fundição e Operadores de Laminagem', N'8121', N'Operadores de instalações de transformação de metais '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8123', N'Operadores de Tratamento Térmico de Metais', N'8121', N'Operadores de instalações de transformação de metais '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8124', N'Trefiladores e Estiradores', N'8121', N'Operadores de instalações de transformação de metais '); ")
        ' Old 8131 becomes 8181, while new 8131 is the target of seven old codes: 8151 to 8155,
        ' 8221 and 8222. The value 8131 is therefore an old code on one side and a merge target on
        ' the other.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8131', N'Forneiros, Fundidores e Trabalhadores Similares de Vidro e Cerâmica', N'8181', N'Operadores de instalações do fabrico de vidro e produtos cerâmicos '); ")
        ' Old 8139 joins old 8131 at 8181. 8181 has no old row, so both conversions end in one
        ' step.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8139', N'Operadores de Instalações de Vidro e Cerâmica Não Classificados em Outra Parte', N'8181', N'Operadores de instalações do fabrico de vidro e produtos cerâmicos '); ")
        ' Old 8141 becomes new 8172, a value that as an old code maps to 3139. Only a single pass
        ' keeps this record at 8172.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8141', N'Operadores de Instalações para Trabalhar Madeiras e Cortiça', N'8172', N'Operador de instalações para o trabalho da madeira e cortiça'); ")
        ' New 8171 is written here without a trailing space, and again for old 8143 at the start
        ' of the next batch with one. Both rows carry the same code, so grouping or joining should
        ' use CodProfNovo rather than NomeProfNovo. A GROUP BY on the name still merges the two in
        ' SQL Server, which ignores trailing spaces, but a .NET dictionary keyed on the name would
        ' see two entries.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8142', N'Operadores de Instalações do Fabrico de Pasta para Papel', N'8171', N'Operador de instalações para o fabrico de pasta de papel e de papel') ")
        ' This call sends rows 7323 to 8142. Old 8143, the other source of 8171, is the first row
        ' of the next batch.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)
        sqlinsert = New System.Text.StringBuilder

        ' Old 8143 becomes 8171. Old 8253 becomes 8143, so a second lookup would carry a cardboard
        ' record to 8171. 8171 has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8143', N'Operadores de Instalações do Fabrico de Papel', N'8171', N'Operador de instalações para o fabrico de pasta de papel e de papel '); ")
        ' Old 8151 becomes new 8131, old 8131 becomes new 8181, and new 8151 is what old 7431,
        ' 8261 and 8269 become. Applied twice, the table would send old 8151 on to 8181, and a
        ' record at new 8151 would be read as old and sent to 8131.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8151', N'Operadores de Instalações de Moagem e Trabalhadores Similares', N'8131', N'Operadores de instalações e máquinas do fabrico de produtos químicos '); ")
        ' Old 8152 to 8155 all become 8131. Old 8262 to 8265 become 8152 to 8155, so a second
        ' lookup sends them to 8131 and a third to 8181.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8152', N'Operadores de Fornos e de Aparelhos de Tratamento Térmico – Indústria Química', N'8131', N'Operadores de instalações e máquinas do fabrico de produtos químicos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8153', N'Operadores de Instalações de Filtração e Separação Químicas', N'8131', N'Operadores de instalações e máquinas do fabrico de produtos químicos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8154', N'Operadores de Aparelhos de Destilação, Reacção, Cristalização e Trabalhadores Similares', N'8131', N'Operadores de instalações e máquinas do fabrico de produtos químicos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8155', N'Operadores de Instalações de Refinação e Armazenamento de Petróleo e Gás', N'8131', N'Operadores de instalações e máquinas do fabrico de produtos químicos '); ")
        ' Old 8159, 8219 and 8290 all become 8189, which has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8159', N'Operadores de Instalações de Tratamento Químico Não Classificados em Outra Parte', N'8189', N'Outros operadores de instalações fixas e de máquinas, n.e.'); ")
        ' Old 8161 leaves the 8xxx range for 3131, which chains on to 3431 and 3341 on repeated
        ' lookups.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8161', N'Operadores de Instalações de Produção de Energia', N'3131', N'Técnico de operação de instalações de produção de energia '); ")
        ' Old 8162 and 8163 both become 8182 with identical names. 8182 has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8162', N'Operadores de Máquinas a Vapor e Caldeiras', N'8182', N'Operador de máquinas a vapor e caldeiras'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8163', N'Operadores de Incineradores, Instalações de Tratamento de Água e Trabalhadores Similares', N'8182', N'Operador de máquinas a vapor e caldeiras'); ")
        ' Old 8172 becomes 3139, the same target as old 3123. New 8172, in turn, is what old 8141
        ' becomes. A record left at 8172 after conversion came from old 8141, not from old 8172.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8172', N'Operadores de Robots Industriais', N'3139', N'Outros técnicos de controlo de processos industriais'); ")
        ' Old 8211 becomes 7223, a self-mapped code. Old 8281 becomes 8211, so it would reach 7223
        ' on a second lookup and stay there.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8211', N'Operadores de Máquinas-Ferramentas – Trabalho em Série dos Metais', N'7223', N'Reguladores e operadores de máquinas-ferramentas para trabalhar metais'); ")
        ' Old 8212 becomes 8114. Old 8282 becomes 8212, so it would reach 8114 on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8212', N'Operadores de Máquinas do Fabrico de Cimento e outros Produtos Químicos e de Transformação de Pedras', N'8114', N'Operadores de máquinas para trabalhar cimento, pedra e outros minerais'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8219', N'Operadores de Máquinas para Trabalhar Metais e Produtos Minerais Não Classificados em Outra Parte', N'8189', N'Outros operadores de instalações fixas e de máquinas, n.e.'); ")
        ' On a second lookup, old 8221 and 8222 would move from 8131 on to 8181, together with the
        ' other records that land on 8131.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8221', N'Operadores de Máquinas de Fabricar Produtos Farmacêuticos e Cosméticos', N'8131', N'Operadores de instalações e máquinas do fabrico de produtos químicos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8222', N'Trabalhadores dos Explosivos', N'8131', N'Operadores de instalações e máquinas do fabrico de produtos químicos '); ")
        ' Old 8223 becomes 8122, which as an old code joins 8121.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8223', N'Operadores de Máquinas do Tratamento das Superfícies dos Metais', N'8122', N'Operador de máquinas de revestimento, metalização e acabamento de metais'); ")
        ' Old 8224 maps to 8132, the same target as old 7344 in the previous batch. Both records
        ' become indistinguishable by code after conversion.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8224', N'Operadores de Máquinas de Revelação', N'8132', N'Operador de máquinas para o fabrico de produtos fotográficos '); ")
        ' Old 8229 and 8232 both become 8142, and old 8142 becomes 8171. Both would therefore
        ' drift to 8171 on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8229', N'Operadores de Máquinas do Fabrico de Produtos Químicos Não Classificados em Outra Parte', N'8142', N'Operador de máquinas para o fabrico de produtos de matérias plásticas'); ")
        ' Old 8231 becomes 8141, old 8141 becomes 8172, and old 8172 becomes 3139. Three repeated
        ' lookups would move a rubber-machine record into the 31xx technician range.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8231', N'Operadores de Máquinas do Fabrico de Artigos de Borracha', N'8141', N'Operador de máquinas para o fabrico de produtos de borracha'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8232', N'Operadores de Máquinas do Fabrico de Artigos de Plástico', N'8142', N'Operador de máquinas para o fabrico de produtos de matérias plásticas'); ")
        ' Old 8240 leaves the 8xxx range for 7523, which it shares with old 7423.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8240', N'Operadores de Máquinas do Fabrico de Artigos em Madeira e Cortiça', N'7523', N'Operador de máquinas e de equipamentos para trabalhar madeira e cortiça'); ")
        ' Old 8251 and 8252 become 7322 and 7323, both of them old codes. They would drift to 7315
        ' and 7316 on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8251', N'Operadores de Máquinas de Imprimir – Artes Gráficas', N'7322', N'Serígrafo e outros operadores de impressão'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8252', N'Operadores de Máquinas de Encadernação', N'7323', N'Encadernadores e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8253', N'Cartonageiros e Operadores de Máquinas de Cartonagem', N'8143', N'Operador de máquinas para o fabrico de produtos de papel'); ")
        ' Old 8261 becomes 8151, the same code as old 7431 and 8269.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8261', N'Operadores de Máquinas de Fiar, Torcer e Bobinar', N'8151', N'Operador de máquinas para preparar, fiar e bobinar, fibras têxteis '); ")
        ' Old 8262 to 8265 shift to 8152 to 8155, each an old code mapped to 8131. Old 8266 shifts
        ' to 8156, which is not an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8262', N'Afinadores, Preparadores e Operadores de Teares (Tecelões)', N'8152', N'Operador de máquinas de tecer e tricotar '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8263', N'Operadores de Máquinas para Confecção', N'8153', N'Operador de máquinas de costura'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8264', N'Operadores de Máquinas de Tratamento de Produtos Têxteis', N'8154', N'Operador de máquinas de branquear, tingir e limpar, tecidos e outros têxteis'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8265', N'Operadores de Máquinas de Preparação de Peles e Couro', N'8155', N'Operador de máquinas para preparar peles com pêlo e couro'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8266', N'Operadores de Máquinas do Fabrico de Calçado e Artigos de Couro', N'8156', N'Operador de máquinas de fabrico de calçado e similares'); ")
        ' The name for new 8151 here has no trailing space, while old 7431 and old 8261 give the
        ' same code with one. The code value is the stable key; the name texts differ only by that
        ' space.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8269', N'Operadores de Máquinas Têxteis e de Vestuário Não Classificados em Outra Parte', N'8151', N'Operador de máquinas para preparar, fiar e bobinar, fibras têxteis'); ")
        ' This row and the seven after it, old 8271 to 8278, all become 8160 with identical names.
        ' 8160 has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8271', N'Operadores de Máquinas de Preparação de Carne e Peixe', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8272', N'Operadores de Máquinas de Fabrico de Produtos Lácteos', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8273', N'Operadores de Máquinas de Moagem', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8274', N'Operadores de Máquinas de Fabrico de Produtos de Padaria, Pastelaria e Produtos à Base de Cereais', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8275', N'Operadores de Máquinas de Tratamento de Frutas e Legumes', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8276', N'Operadores de Máquinas da Produção e Refinação de Açúcar', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8277', N'Operadores de Máquinas da Preparação de Chá, Café e Cacau', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8278', N'Cervejeiros e Operadores de Máquinas da Preparação de Vinhos e de Outras Bebidas', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares') ")
        ' This call sends rows 8143 to 8278. Only the final batch, from 8279 to 9999, remains
        ' after it.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)
        sqlinsert = New System.Text.StringBuilder

        ' The 8160 name here ends in two spaces, while the eight 8160 rows at the end of the
        ' previous batch (old 8271 to 8278) have none. With this row, nine old codes map to 8160.
        ' Counting them by name in any tool that keeps trailing spaces would split them 8 + 1.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8279', N'Operadores de Máquinas do Fabrico do Tabaco', N'8160', N'Operadores de máquinas do fabrico de produtos alimentares e similares  '); ")
        ' Old 8281 becomes 8211, which becomes 7223 and stays there.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8281', N'Montadores de Construções Mecânicas', N'8211', N'Montador de maquinaria mecânica'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8282', N'Montadores de Aparelhagem Eléctrica e Electrónica', N'8212', N'Montador de equipamentos eléctricos e electrónicos'); ")
        ' Old 8284 and 8285 both become 8219, and old 8219 becomes 8189, so both would drift to
        ' 8189.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8284', N'Montadores de Artigos em Metal, Borracha e Materiais Plásticos', N'8219', N'Outros trabalhadores da montagem '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8285', N'Montadores de Artigos em Madeira', N'8219', N'Outros trabalhadores da montagem '); ")
        ' Old 8290 reaches 8189 directly, in one step.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8290', N'Outros Operadores de Máquinas e Trabalhadores da Montagem Não Classificados em Outra Parte', N'8189', N'Outros operadores de instalações fixas e de máquinas, n.e.'); ")
        ' 8311, 8312 and 8322 keep their values and are fixed points.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8311', N'Maquinistas de Locomotivas', N'8311', N'Maquinista de locomotivas'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8312', N'Manobradores de Estação e Trabalhadores Similares', N'8312', N'Guarda-freios, agulheiro e agente de manobras de caminhos-de-ferro'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8322', N'Condutores de Veículos Ligeiros', N'8322', N'Motoristas de automóveis ligeiros, táxis e carrinhas '); ")
        ' Old 8323 becomes 8331, and old 8324 becomes 8332. Old 8331 and 8332 become 8341 and
        ' 8342. On a second lookup, bus and truck driver records would move on to the agricultural
        ' and excavation machine codes.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8323', N'Condutores de Veículos Pesados de Passageiros e Carros Eléctricos', N'8331', N'Motoristas de autocarros e guarda-freios de eléctricos '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8324', N'Condutores de Veículos Pesados de Mercadorias', N'8332', N'Motorista de veículos pesados de mercadorias'); ")
        ' Old 8331 to 8334 map in order to 8341 to 8344, and old 8340 maps to 8350. None of these
        ' new codes is an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8331', N'Condutores de Máquinas Agrícolas e Florestais', N'8341', N'Operador de máquinas agrícolas e florestais, móveis'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8332', N'Condutores de Máquinas de Escavação e Terraplanagem', N'8342', N'Operador de máquinas de escavação, terraplenagem e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8333', N'Operadores de Gruas e de Outros Aparelhos de Elevação e Transporte', N'8343', N'Operador de gruas, guindastes e similares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8334', N'Operadores de Veículos e Equipamentos de Elevação', N'8344', N'Operador de empilhadores '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'8340', N'Mestres, Marinheiros e Trabalhadores Similares', N'8350', N'Tripulação de convés de navios e similares '); ")
        ' Old 9111 leaves the 9xxx range for 5212. New 9111 is the target of old 9131, so a second
        ' lookup would move a house-cleaning record to 5212.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9111', N'Vendedores Ambulantes de Produtos Comestíveis', N'5212', N'Vendedor ambulante de produtos alimentares'); ")
        ' Old 9112 becomes 9520. Old 9132 becomes 9112, so it would reach 9520 on a second lookup.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9112', N'Vendedores Ambulantes de Produtos Não Comestíveis', N'9520', N'Vendedor ambulante (excepto de alimentos) '); ")
        ' Old 9113, 9141 and 9152 also leave the 9xxx range, for 5243, 5153 and 5414.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9113', N'Vendedores por Telefone e ao Domicílio', N'5243', N'Vendedor ao domicílio '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9120', N'Engraxadores e Trabalhadores Similares', N'9510', N'Prestador de serviços na rua'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9131', N'Pessoal de Limpeza de Casas Particulares e Trabalhadores Similares', N'9111', N'Trabalhador de limpeza em casas particulares'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9132', N'Pessoal de Limpeza de Escritórios, Hotéis e Trabalhadores Similares', N'9112', N'Trabalhador de limpeza em escritórios, hotéis e outros estabelecimentos'); ")
        ' Old 9133 becomes 9121, which has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9133', N'Lavadeiras e Engomadores de Roupa', N'9121', N'Lavadeiro e engomador de roupa '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9141', N'Pessoal de Vigilância e Limpeza – Prédios e Outros Edifícios', N'5153', N'Porteiro de edifícios'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9142', N'Lavadores de Vidros, de Veículos e Colocadores de Anúncios', N'9129', N'Outro trabalhador de limpeza manual '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9151', N'Estafetas, Distribuidores, Bagageiros e Trabalhadores Similares', N'9621', N'Estafetas, bagageiros e distribuidores '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9152', N'Porteiros, Guardas e Trabalhadores Similares', N'5414', N'Segurança (vigilante privado), porteiros e similares'); ")
        ' Old 9151, 9153 and 9162 become 9621, 9629 and 9613, and none of these is an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9153', N'Controladores de Salas de Jogos e Trabalhadores Similares', N'9629', N'Outras profissões elementares, n.e. '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9162', N'Cantoneiros de Limpeza e Trabalhadores Similares', N'9613', N'Cantoneiros de limpeza, empregados de lavabos e similares'); ")
        ' 9211, 9311, 9312, 9332 and 9333 keep their values and are fixed points.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9211', N'Trabalhadores Agrícolas Não Qualificados', N'9211', N'Trabalhador não qualificado da agricultura (exclui horticultura e floricultura)'); ")
        ' Old 9212 and 9213 become 9215 and 9216, neither of which is an old code.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9212', N'Trabalhadores Florestais Não Qualificados', N'9215', N'Trabalhador não qualificado da floresta '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9213', N'Trabalhadores das Pescas Não Qualificados', N'9216', N'Trabalhadores não qualificados, da pesca e aquicultura'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9311', N'Trabalhadores Não Qualificados das Minas', N'9311', N'Trabalhadores não qualificados das minas e pedreiras '); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9312', N'Serventes da Construção Civil e Obras Públicas, Porta Miras e Trabalhadores Similares', N'9312', N'Trabalhador não qualificado de engenharia civil '); ")
        ' Old 9313 leaves the 9xxx range for 7132, the head of the run 7132, 7122, 7112, 7542.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9313', N'Enceradores e Trabalhadores Similares da Construção Civil', N'7132', N'Pintores à pistola e envernizadores'); ")
        ' Old 9321 becomes 9612, which has no old row.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9321', N'Ensaiadores e Outros Trabalhadores Similares', N'9612', N'Trabalhador da triagem de resíduos'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9322', N'Trabalhadores Não Qualificados da Indústria Transformadora', N'9329', N'Outros trabalhadores não qualificados da indústria transformador'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9332', N'Condutores de Veículos de Tracção Animal', N'9332', N'Condutor de veículos de tracção animal'); ")
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9333', N'Carregadores e Descarregadores de Mercadorias', N'9333', N'Carregadores e descarregadores não qualificados de mercadorias'); ")
        ' 9998 and 9999 map to themselves. Records holding them keep the same value after
        ' conversion, but only because the codes are listed here. An old code with no row, such as
        ' 2144, 3117 or 4114 (each absent between its listed neighbours), returns nothing from a
        ' lookup on CodProfAntigo. Whatever converts records has to handle those codes separately.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9998', N'Profissão Desconhecida', N'9998', N'Profissão Desconhecida'); ")
        ' As with 9998, the old and new names here are identical text, case included. This row
        ' closes the final batch, so it has no trailing separator.
        sqlinsert.Append("INSERT INTO [dbo].[Tmp_RelacaoProfissoes] ([CodProfAntigo], [NomeProfAntigo], [CodProfNovo], [NomeProfNovo]) VALUES (N'9999', N'Sem Profissão', N'9999', N'Sem Profissão') ")
        ' The last batch holds 41 rows where the others hold 40, so a complete run leaves 8 × 40 +
        ' 41 = 361 rows. No new builder follows because nothing is appended after this call. A row
        ' count other than 361 after the method returns means a batch did not complete.
        Actualizacoes_Funcoes.ExecuteSQL(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString, sqlinsert.ToString, 6000)

#End Region


    End Sub

End Class
