' Runs database maintenance scripts against the database of the SubSonic provider named by
' NomeProvider, always sending SQL through ExecuteSQL with that provider's default connection
' string. One routine checks whether the module record with key 1 can be loaded. If it can't, the
' routine drops any existing TMP_ModuloCurricular table and then rebuilds it through
' GeraTabela_TMP_ModuloCurricular. The other routine builds one long batch of INSERT statements
' for the D_NacionalidadeFSE lookup table and executes it in a single call. The two routines share
' no state, and neither depends on the other having run.
Imports MilaLia.Core.Actualizacoes_Scripts
Imports MilaLia.Core.Actualizacoes_Bases
Imports System.Data.SqlClient
Imports BriteRix.Actualizacoes_Funcoes
Imports SubSonic

Partial Public Class Actualizacoes_Scripts

#Region "CorreuBem"

    ''' <summary>
    ''' Cria a Tabela "TMP_ModuloCurricular" apenas para o resgisto que tenha Codigo Interno = 1
    ''' Usado no Ínicio do Processo, é imperativo verificar se Modulos Currículares necessitam de ser criados
    ''' GeraTabela_TMP_ModuloCurricular está definido em Actualizacoes_Scripts.vb
    ''' </summary>
    Public Shared Sub VerificaScriptCriarTabelaTMP_ModuloCurricularCorreuBem(NomeProvider As String)
        'Padrão : Codigo Interno = 1
        Dim ModuloCurricular1 As New DAL.ModuloCurricular(1)
        ' The record is loaded by key 1, and a CodigoInterno of 0 is treated as meaning that
        ' record is absent. If key 1 loads with a nonzero CodigoInterno, the whole method does
        ' nothing: no drop and no regeneration. If it reads 0, both steps below run.
        If ModuloCurricular1.CodigoInterno = 0 Then
            ' A plain DROP TABLE fails in SQL Server when the table does not exist, so the
            ' existence check guards the drop. On a database that never had TMP_ModuloCurricular,
            ' this branch is skipped and the method goes straight to regeneration.
            If VerificaExisteTabela("TMP_ModuloCurricular", NomeProvider) Then
                Dim CMD As String = "DROP TABLE TMP_ModuloCurricular"
                ' The existence check and the drop both use the same NomeProvider, so they target
                ' the same database. Dropping first means GeraTabela_TMP_ModuloCurricular never
                ' works alongside an earlier copy of TMP_ModuloCurricular.
                ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, CMD)
            End If
            ' This runs whenever the key-1 record is missing, whether or not a drop happened
            ' above. It is gated only by the CodigoInterno test.
            GeraTabela_TMP_ModuloCurricular(NomeProvider)
        End If
    End Sub
#End Region

#Region " Correcção #3906 - Nacionalidades FSE Anteriores a 2016"

    ''' <summary>
    ''' Inserts a fixed set of 59 nationality rows into D_NacionalidadeFSE: codes '1' to '58' plus
    ''' '99'. Nothing here checks for rows that already exist, so calling it a second time sends the
    ''' same 59 inserts again. Whether those repeats are rejected or stored depends on the table's
    ''' own constraints.
    ''' </summary>
    Public Shared Sub CriaRegistosNacionalidadeFSE(NomeProvider As String)
        ' The empty start value is overwritten at once by the first INSERT. Each later line
        ' appends to the text, so the order of the lines is the order in which the server runs the
        ' statements.
        Dim sSQL_Final As String = ""
        ' Every statement uses the same column order. CodigoFSE is written as quoted text and
        ' FK_Misi as an unquoted integer. CreatedOn and ModifiedOn both take GETDATE() on the
        ' server, so a new row starts with matching created and modified audit values. The
        ' trailing "; " keeps the next appended INSERT a separate statement.
        sSQL_Final = "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('1', 'França', 250, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('2', 'Holanda', 528, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('3', 'Alemanha', 276, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        ' The tab before the number is ordinary whitespace in SQL and does not change the inserted
        ' value. The same holds for the other lines with a tab in that position.
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('4', 'Itália',	380, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('5', 'Reino Unido', 826, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('6', 'Irlanda', 372, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('7', 'Dinamarca', 208, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('8', 'Grécia', 300, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        ' CodigoFSE values follow the numbering of the lines, not the alphabet. For example, '9'
        ' here sits between '8' and '10', so reordering lines changes only the execution order,
        ' not the codes.
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('9', 'Portugal', 620, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('10', 'Espanha', 724, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('11', 'Bélgica', 56, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('12', 'Luxemburgo', 442, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('13', 'Suécia', 752, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('14', 'Finlândia', 246, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('15', 'Áustria', 40, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('16', 'Suíça',	756, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('17', 'Malta',	470, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('18', 'Turquia', 792, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('19', 'Estónia', 233, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('20', 'Lituânia', 440, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('21', 'Polónia', 616, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        ' This row and the one with code '29' carry the only negative FK_Misi values in the batch,
        ' -1 and -2. Any query that keeps only positive FK_Misi values leaves out exactly these
        ' two rows.
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('22', 'República Checa', -1, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('23', 'Eslováquia', 703, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('24', 'Hungria', 348, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('25', 'Roménia', 642, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('26', 'Bulgária', 100, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('27', 'Rússia', 643, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('28', 'Eslovénia', 705, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        ' The value -2 differs from the -1 used for code '22', so the two negative rows still have
        ' distinct FK_Misi values.
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('29', 'União da Sérvia e do Montenegro', -2, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        ' Across all 59 rows, every FK_Misi value is distinct, including -1, -2 and 0. A row added
        ' with a value already in use would break that one-to-one pairing between CodigoFSE and
        ' FK_Misi.
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('30', 'Marrocos', 504, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('31', 'Tunísia', 788, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('32', 'Egipto', 818, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('33', 'Cabo Verde', 132, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('34', 'Guiné-Bissau', 624, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('35', 'Nigéria', 566, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('36', 'São Tomé e Príncipe', 678, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('37', 'Angola', 24, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('38', 'Moçambique', 508, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('39', 'África do Sul', 710, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('40', 'Estados Unidos da América',	840, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('41', 'Canadá', 124, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('42', 'México', 484, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('43', 'Cuba', 192, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('44', 'Colômbia', 170, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('45', 'Venezuela', 862, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('46', 'Perú', 604, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        ' Changing a Designacao here affects only the text stored for that code. CodigoFSE and
        ' FK_Misi are inserted independently of the name.
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('47', 'Brasil', 76, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('48', 'Uruguai', 858, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('49', 'Chipre', 196, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('50', 'Iraque', 368, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('51', 'Irão', 364, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('52', 'Paquistão',	586, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('53', 'Índia',	356, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('54', 'Tailândia',	764, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('55', 'China',	156, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('56', 'Coreia do Sul',	410, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('57', 'Japão',	392, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        ' Code '58' ends the unbroken run from '1'. The last row jumps to '99', so codes '59' to
        ' '98' are never inserted by this method.
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('58', 'Austrália',	36, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ'); "
        ' This is the only statement without a trailing "; ". T-SQL does not need a terminator on
        ' the final statement, but any INSERT appended after this one must add a separator first.
        ' Outra is also the only row with FK_Misi 0.
        sSQL_Final = sSQL_Final & "INSERT INTO D_NacionalidadeFSE(CodigoFSE, Designacao, FK_Misi, CreatedOn, Createdby, ModifiedOn, ModifiedBy) Values ('99', 'Outra',	0, GETDATE(), 'INOVAR +AZ', GETDATE(), 'INOVAR +AZ') "
        ' All 59 statements go to the server in one ExecuteSQL call. No transaction is opened in
        ' this method, so the inserts are not grouped into one transaction here.
        ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, sSQL_Final)
    End Sub

#End Region

End Class
