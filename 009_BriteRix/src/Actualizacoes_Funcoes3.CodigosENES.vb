' One-off database maintenance routines, each given a provider name (or, for the IBAN routine, a
' connection string) and run as SQL through Actualizacoes_Funcoes.ExecuteSQL, with
' Actualizacoes_Funcoes.GetDataSet used where a routine must read before it writes. The routines
' share no state and each can be called on its own. Order matters inside several of them: in the
' course-code routine the insert must come before the updates, and in the averbamento routine the
' second statement overrides the first. The module-tempos routine first builds a per-year
' lesson-length table in memory, then uses it to spread each offer's total periods across its
' modules.
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Partial Public Class Actualizacoes_Funcoes3
    ''' <summary>
    ''' Adiciona aos cursos já existentes os códigos de curso do ENES
    ''' </summary>
    ''' <param name="NomeProvider"></param>
    ''' <remarks></remarks>
    Public Shared Sub AtualizaCodigosENES(ByVal NomeProvider As String)
        Dim strSQL As String = ""

        ' Creates one D_CursosENES row, with an empty code, for each C_Curso whose key is not yet
        ' in D_CursosENES, so running this again adds no duplicate rows. This must run before the
        ' UPDATE batches below, because an UPDATE only changes rows that already exist.
        strSQL = "INSERT INTO D_CursosENES (FK_Curso, CodigoENES, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
        strSQL += "SELECT PK_Curso AS FK_Curso, '' AS CodigoENES, GETDATE() AS CreatedON, 'INOVAR + AZ V2012.74', GETDATE() AS CreatedON, 'INOVAR + AZ V2012.74' "
        strSQL += "FROM C_Curso "
        strSQL += "WHERE (PK_Curso NOT IN "
        strSQL += "(SELECT FK_Curso "
        strSQL += "FROM D_CursosENES))"
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        ' Each batch joins up to ten UPDATE statements with semicolons and sends them in one
        ' ExecuteSQL call. One code can cover several courses; for example, 5215, 5214 and 5216
        ' all get 'P04'. An id with no D_CursosENES row matches nothing and changes nothing. If an
        ' id appeared in two statements, the later one would win.
        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P01' WHERE (FK_Curso IN (5212)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'R01' WHERE (FK_Curso IN (5224)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'R02' WHERE (FK_Curso IN (5225)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'R03' WHERE (FK_Curso IN (5226)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'R04' WHERE (FK_Curso IN (5227)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P03' WHERE (FK_Curso IN (5213)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P04' WHERE (FK_Curso IN (5215, 5214, 5216)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P05' WHERE (FK_Curso IN (5193)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P06' WHERE (FK_Curso IN (5329)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P07' WHERE (FK_Curso IN (5349)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        ' Same pattern as the batch above; the mapping continues in later batches. Courses listed
        ' in none of the batches keep the empty code set by the insert.
        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P08' WHERE (FK_Curso IN (5328)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P09' WHERE (FK_Curso IN (5217)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P10' WHERE (FK_Curso IN (5219)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P15' WHERE (FK_Curso IN (5220, 5341)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P16' WHERE (FK_Curso IN (5160, 5211)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P17' WHERE (FK_Curso IN (5221)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'R05' WHERE (FK_Curso IN (5334)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P18' WHERE (FK_Curso IN (5222)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P19' WHERE (FK_Curso IN (5223)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P20' WHERE (FK_Curso IN (5228)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P21' WHERE (FK_Curso IN (5229)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P12' WHERE (FK_Curso IN (5233, 5232, 5234, 5230, 5231)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P22' WHERE (FK_Curso IN (5153, 5335, 5343)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P23' WHERE (FK_Curso IN (5235)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P24' WHERE (FK_Curso IN (5236, 5338)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P25' WHERE (FK_Curso IN (5237)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P26' WHERE (FK_Curso IN (5206)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P27' WHERE (FK_Curso IN (5171, 5337)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P28' WHERE (FK_Curso IN (5238)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P29' WHERE (FK_Curso IN (5330, 5178, 5180, 5179, 5176, 5175, 5177)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P30' WHERE (FK_Curso IN (5194)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P31' WHERE (FK_Curso IN (5168, 5346)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P32' WHERE (FK_Curso IN (5239)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P34' WHERE (FK_Curso IN (5240)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P35' WHERE (FK_Curso IN (5196, 5195)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P36' WHERE (FK_Curso IN (5275)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P33' WHERE (FK_Curso IN (5241)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P37' WHERE (FK_Curso IN (5243)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'R06' WHERE (FK_Curso IN (5244)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P39' WHERE (FK_Curso IN (5245)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P38' WHERE (FK_Curso IN (5246)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P40' WHERE (FK_Curso IN (5181)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P42' WHERE (FK_Curso IN (5182)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P43' WHERE (FK_Curso IN (5183)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P44' WHERE (FK_Curso IN (5184)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P45' WHERE (FK_Curso IN (5185)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P41' WHERE (FK_Curso IN (5186)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P46' WHERE (FK_Curso IN (5187)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P47' WHERE (FK_Curso IN (5199, 5198, 5163, 5197)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P48' WHERE (FK_Curso IN (5147)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P49' WHERE (FK_Curso IN (5155, 5200)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P50' WHERE (FK_Curso IN (5159, 5201)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P51' WHERE (FK_Curso IN (5332)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P55' WHERE (FK_Curso IN (5204)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P52' WHERE (FK_Curso IN (5156)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P57' WHERE (FK_Curso IN (5165, 5340)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P53' WHERE (FK_Curso IN (5191)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P54' WHERE (FK_Curso IN (5208)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P56' WHERE (FK_Curso IN (5192)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P58' WHERE (FK_Curso IN (5205)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P59' WHERE (FK_Curso IN (5190, 5345)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P60' WHERE (FK_Curso IN (5164, 5188)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P61' WHERE (FK_Curso IN (5151)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P63' WHERE (FK_Curso IN (5252, 5249, 5250, 5251, 5202)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P64' WHERE (FK_Curso IN (5172, 5344)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P65' WHERE (FK_Curso IN (5203)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P66' WHERE (FK_Curso IN (5189)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P14' WHERE (FK_Curso IN (5254)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P67' WHERE (FK_Curso IN (5255)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P69' WHERE (FK_Curso IN (5326)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P68' WHERE (FK_Curso IN (5347)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P70' WHERE (FK_Curso IN (5257)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P71' WHERE (FK_Curso IN (5157, 5325)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P72' WHERE (FK_Curso IN (5152, 5161, 5162)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P74' WHERE (FK_Curso IN (5259, 5258)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P75' WHERE (FK_Curso IN (5331)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P13' WHERE (FK_Curso IN (5261)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P76' WHERE (FK_Curso IN (5154, 5327)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P77' WHERE (FK_Curso IN (5248, 5339)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P78' WHERE (FK_Curso IN (5262)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P79' WHERE (FK_Curso IN (5166)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P81' WHERE (FK_Curso IN (5263, 5264)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P82' WHERE (FK_Curso IN (5282, 5170, 5342)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P83' WHERE (FK_Curso IN (5265)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P84' WHERE (FK_Curso IN (5266)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P85' WHERE (FK_Curso IN (5267)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P86' WHERE (FK_Curso IN (5268)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P87' WHERE (FK_Curso IN (5210)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P88' WHERE (FK_Curso IN (5209)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P90' WHERE (FK_Curso IN (5272)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        strSQL = "UPDATE D_CursosENES SET CodigoENES = 'P91' WHERE (FK_Curso IN (5269)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P92' WHERE (FK_Curso IN (5270, 5336)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P93' WHERE (FK_Curso IN (5173)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P94' WHERE (FK_Curso IN (5273)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P95' WHERE (FK_Curso IN (5207)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P96' WHERE (FK_Curso IN (5167)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P97' WHERE (FK_Curso IN (5174)); "
        strSQL += "UPDATE D_CursosENES SET CodigoENES = 'P98' WHERE (FK_Curso IN (5274)) "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
    End Sub

    ''' <summary>
    ''' Coloca estado para indicar que o ficheiro de Averbamento foi criado ou não
    ''' </summary>
    ''' <param name="NomeProvider"></param>
    ''' <remarks></remarks>
    Public Shared Sub CriaRegistosAverbamentoMatricula(ByVal NomeProvider As String)
        Dim strSQL As String = ""

        ' Sets FK_Averbamento = 1 on each enrolment that has at least one line in a class whose
        ' FK_Ano is not 16. The join goes from M_LinhaMatricula to M_OfertaTurno, then to
        ' M_OfertaCurricular, then to M_Turma. GROUP BY makes the subquery return each enrolment
        ' key once.
        strSQL = "UPDATE M_Matricula SET FK_Averbamento = 1 WHERE (PK_Matricula IN "
        strSQL += "(SELECT M_Matricula.PK_Matricula "
        strSQL += "FROM M_OfertaTurno INNER JOIN "
        strSQL += "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        strSQL += "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        strSQL += "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        strSQL += "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        strSQL += "WHERE(M_Turma.FK_Ano <> 16) "
        strSQL += "GROUP BY M_Matricula.PK_Matricula) "
        strSQL += ")"
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

        ' Runs after the statement above, so an enrolment with lines in both kinds of class ends
        ' with 3. Enrolments with no lines at all are left with whatever value they had before.
        strSQL = "UPDATE M_Matricula SET FK_Averbamento = 3 WHERE (PK_Matricula IN "
        strSQL += "(SELECT M_Matricula.PK_Matricula "
        strSQL += "FROM M_OfertaTurno INNER JOIN "
        strSQL += "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        strSQL += "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        strSQL += "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        strSQL += "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        strSQL += "WHERE(M_Turma.FK_Ano = 16) "
        strSQL += "GROUP BY M_Matricula.PK_Matricula) "
        strSQL += ")"
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
    End Sub

    ''' <summary>
    ''' Actualização na Avaliação Qualitativa
    ''' </summary>
    ''' <param name="Tipo"></param>
    ''' <param name="Descricao"></param>
    ''' <param name="NomeProvider"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdateAvaliacaoQualitativa(ByVal Tipo As Integer, ByVal Descricao As String, ByVal NomeProvider As String)
        Dim strSQL As String = ""

        ' Overwrites Descricao on every row with the given Tipo; if no such row exists, nothing
        ' changes. Doubling single quotes keeps a description that contains an apostrophe as one
        ' SQL literal, e.g. "d'aluno" becomes 'd''aluno'.
        strSQL = "UPDATE D_AvaliacaoQualitativa SET Descricao = '" & Replace(Descricao, "'", "''") & "' WHERE (Tipo = " & Tipo & ")"
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
    End Sub

    ''' <summary>
    ''' Cria possíveis avaliações qualitativas
    ''' </summary>
    ''' <param name="Tipo"></param>
    ''' <param name="Descricao"></param>
    ''' <param name="NomeProvider"></param>
    ''' <remarks></remarks>
    Public Shared Sub CriaAvaliacaoQualitativa(ByVal Tipo As Integer, ByVal Descricao As String, ByVal NomeProvider As String)
        Dim strSQL As String = ""
        Dim ds As DataSet

        ' Checks whether any row already exists for this Tipo. The insert below runs only when the
        ' result is empty, so repeated calls with the same Tipo create one row, and an existing
        ' description is never replaced here.
        strSQL = "SELECT PK_AvaliacaoQualitativa FROM D_AvaliacaoQualitativa WHERE (Tipo = " & Tipo & ") GROUP BY PK_AvaliacaoQualitativa"
        ds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
        If ds.Tables(0).Rows.Count = 0 Then
            ' The new row is always given FK_Escola 1.
            strSQL = "INSERT INTO D_AvaliacaoQualitativa (Tipo, Descricao, FK_Escola) VALUES (" & Tipo & ", '" & Replace(Descricao, "'", "''") & "', 1)"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
        End If
    End Sub

    ''' <summary>
    ''' Coloca os cursos no cronograma para controlar lançamentos da Prova de Aptidão Profissional
    ''' </summary>
    ''' <param name="NomeProvider"></param>
    ''' <remarks></remarks>
    Public Shared Sub ColocaCursoNoCronogramaPAP(ByVal NomeProvider As String)
        Dim strSQL As String = ""
        Dim ds As DataSet
        Dim AnoLectivo As Integer
        Dim FK_Curso As Integer

        ' Each distinct school year in D_CronogramaPAP is handled on its own. Within a year, rows
        ' with FK_Curso = 0 serve as the template that is copied for each course.
        strSQL = "SELECT AnoLectivo FROM D_CronogramaPAP GROUP BY AnoLectivo"
        ds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
        For Each dRow As DataRow In ds.Tables(0).Rows
            AnoLectivo = dRow("AnoLectivo")

            ' Finds the courses taught in this year by following M_Turma to M_OfertaCurricular,
            ' then C_DistribuicaoCurricular, then C_MatrizCurricular. GROUP BY returns each course
            ' once.
            strSQL = "SELECT C_MatrizCurricular.FK_Curso "
            strSQL += "FROM M_Turma INNER JOIN "
            strSQL += "M_OfertaCurricular ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN "
            strSQL += "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN "
            strSQL += "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular "
            strSQL += "WHERE (M_Turma.AnoLectivo = " & AnoLectivo & ") "
            strSQL += "GROUP BY C_MatrizCurricular.FK_Curso"
            Dim ds2 As DataSet = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)

            For Each dRow2 As DataRow In ds2.Tables(0).Rows
                FK_Curso = dRow2.Item("FK_Curso")

                ' Copies every template row of the year and stamps it with the course id. For
                ' example, 4 template rows and 3 courses give 12 new rows. The template rows
                ' themselves stay unchanged, so each call inserts a fresh set of copies.
                strSQL = "INSERT INTO D_CronogramaPAP (FK_Escola, AnoLectivo, Fase, Actividade, DataLimite, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, FK_Curso) "
                strSQL += "SELECT FK_Escola, AnoLectivo, Fase, Actividade, DataLimite, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, " & _
                    FK_Curso & " AS FK_Curso FROM D_CronogramaPAP WHERE (AnoLectivo = " & AnoLectivo & ") AND (FK_Curso = 0)"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSQL)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Coloca o ano lectivo vazio nas correspondências de horários processados a partir do Zoom
    ''' </summary>
    ''' <param name="NomeProvider"></param>
    ''' <remarks></remarks>
    Public Shared Sub RemoveAnoLetivoCorrespondenciasHorariosProfessor(ByVal NomeProvider As String)

        ' Returns at once on databases that do not have this table, so the routine can be called
        ' everywhere.
        If Not Actualizacoes_Funcoes.VerificaExisteTabela("H_CorrespondenciasHorariosProfissional", NomeProvider) Then
            Exit Sub
        End If

        ' Takes the rows whose Item starts with 'Professores', strips that word and casts the rest
        ' to int. Rows are sorted so the largest number comes first. The cast requires that
        ' remainder to be numeric.
        Dim strSql As String = "SELECT PK_ProgressoImportacao ,cast(REPLACE([Item],'Professores','') as int )  as ano FROM H_CorrespondenciasHorariosProfissional  where Item like 'Professores%' order by ano desc "
        Dim dataTable As DataTable = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSql).Tables(0)
        If dataTable.Rows.Count = 0 Then Exit Sub
        ' Keeps only the row with the highest number. For example, with 'Professores5' and
        ' 'Professores7', the row for 7 is renamed 'Professores' and the row for 5 is deleted.
        Dim PK = dataTable.Rows(0).Item("PK_ProgressoImportacao")
        Dim stringSQL As String = " update H_CorrespondenciasHorariosProfissional set item = 'Professores' where PK_ProgressoImportacao = " & PK
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, stringSQL)
        ' The renamed row still matches 'Professores%', so excluding its key is what keeps it from
        ' being deleted here.
        stringSQL = " delete from H_CorrespondenciasHorariosProfissional where Item like 'Professores%' and PK_ProgressoImportacao <> " & PK
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, stringSQL)

    End Sub


    ''' <summary>
    ''' Fills CargaHorariaTempos on each module distribution by converting its hour load into lesson
    ''' periods. Within each curricular offer, the last module absorbs the rounding so the modules
    ''' add up to the offer's total periods.
    ''' </summary>
    Public Shared Sub ColocaTemposNaDistribuicaoModulo(ByVal NomeProvider As String)
        Dim strSql As String = ""
        Dim dsEscola As New DataSet
        Dim strConn As String = DataService.GetInstance(NomeProvider).DefaultConnectionString
        Dim usaTempos As Boolean = False
        Dim DuracaoTempoLectivo As New Dictionary(Of Integer, Double)

        ' Only the first configuration row is read. When its flag is true, one period counts as
        ' one hour, so periods equal hours rounded up. A null or missing value leaves the flag
        ' false.
        strSql = "SELECT DISTINCT SumariosPorHoraInicioFim FROM D_Configuracao "
        dsEscola = Actualizacoes_Funcoes.GetDataSet(strConn, strSql)
        If dsEscola.Tables(0).Rows.Count > 0 Then
            If dsEscola.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then usaTempos = dsEscola.Tables(0).Rows(0).Item(0)
        End If

        ' Builds the period length in hours for each school year: NumMinutosTempoLetivo divided by
        ' 60, with 45 minutes used when the value is 0 or missing. For example, 45 gives 0.75 and
        ' 50 gives about 0.833. If a year appears twice, the first row wins.
        strSql = "SELECT Ano, NumMinutosTempoLetivo FROM D_AnoLectivo"
        dsEscola = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, strSql)
        For Each dR As DataRow In dsEscola.Tables(0).Rows
            Dim anoLec As Integer = dR.Try("Ano", 0)
            Dim TempoLec As Double = dR.Try(Of Double)("NumMinutosTempoLetivo", 0)
            If TempoLec = 0 Then TempoLec = 45
            Dim valorTempoLetivo As Double = TempoLec / 60
            If usaTempos Then
                valorTempoLetivo = 1
            End If

            If Not DuracaoTempoLectivo.ContainsKey(anoLec) Then
                DuracaoTempoLectivo.Add(anoLec, valorTempoLetivo)
            End If
        Next

        ' Loads each module with positive CargaHoraria, together with its offer's total hours
        ' (CargaHorariaDisciplina) and its class's school year. When no such module exists, there
        ' is nothing to update.
        strSql = "SELECT M_DistribuicaoModulo.FK_ModuloCurricular, M_DistribuicaoModulo.Numero, M_DistribuicaoModulo.PK_DistribuicaoModulo, M_DistribuicaoModulo.Ordem, "
        strSql += "M_DistribuicaoModulo.CargaHoraria, M_DistribuicaoModulo.FK_OfertaCurricular, M_Turma.AnoLectivo, M_OfertaCurricular.CargaHoraria AS CargaHorariaDisciplina "
        strSql += "FROM M_DistribuicaoModulo INNER JOIN "
        strSql += "M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        strSql += "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        strSql += "WHERE(M_DistribuicaoModulo.CargaHoraria > 0) "
        strSql += "GROUP BY M_DistribuicaoModulo.FK_ModuloCurricular, M_DistribuicaoModulo.Numero, M_DistribuicaoModulo.PK_DistribuicaoModulo, M_DistribuicaoModulo.Ordem, "
        strSql += "M_DistribuicaoModulo.CargaHoraria, M_DistribuicaoModulo.FK_OfertaCurricular, M_Turma.AnoLectivo, M_OfertaCurricular.CargaHoraria "
        strSql += "ORDER BY M_DistribuicaoModulo.FK_OfertaCurricular"
        dsEscola = Actualizacoes_Funcoes.GetDataSet(strConn, strSql)
        If dsEscola.Tables(0).Rows.Count = 0 Then Exit Sub

        ' Distinct is the extension from MilaLia.Core.Extensions.Data; it yields each offer id
        ' once, and each id drives one batch of updates.
        Dim ListOfertas As List(Of Integer) = dsEscola.Tables(0).Distinct("FK_OfertaCurricular").ToList

        For i = 0 To ListOfertas.Count - 1
            ' This count of the offer's modules is how the loop recognises the last module, which
            ' gets the remainder instead of its own rounded value.
            Dim numVezesModulos As Integer = dsEscola.Tables(0).Select("FK_OfertaCurricular = " & ListOfertas(i) & "").Length
            Dim iModulo As Integer = 1
            Dim TemposTotalModulo As Double = 0
            Dim cargaDisciplina As Double

            strSql = ""
            ' Modules are processed in Ordem order, so the same module is always the one that
            ' absorbs the difference. The UPDATE statements are collected into one string and sent
            ' once per offer.
            For Each dR As DataRow In dsEscola.Tables(0).Select("FK_OfertaCurricular = " & ListOfertas(i) & "", "Ordem ASC")
                Dim idModulo As Integer = dR.Try("PK_DistribuicaoModulo", 0)
                Dim carHorr As Double = dR.Try(Of Double)("CargaHoraria", 0)
                Dim CargaHorariaDisciplina As Double = dR.Try(Of Double)("CargaHorariaDisciplina", 0)
                Dim anoLec As Integer = dR.Try("AnoLectivo", 0)

                Dim horasModulo As Integer = 0
                Dim valorTempoLetivo As Double = 0
                If DuracaoTempoLectivo.ContainsKey(anoLec) Then
                    valorTempoLetivo = DuracaoTempoLectivo(anoLec)
                End If
                ' A module whose school year has no entry in the table is skipped and gets no
                ' update.
                If valorTempoLetivo = 0 Then
                    Continue For
                End If
                ' Total periods for the offer. Rounding to two decimals before taking the ceiling
                ' keeps floating-point noise from adding a period. For example, 30 hours / 0.75
                ' gives 40 periods.
                cargaDisciplina = Math.Ceiling(Math.Round(CargaHorariaDisciplina / valorTempoLetivo, 2))

                If valorTempoLetivo <> 0 Then
                    ' Periods for this module, rounded up. For example, 10 hours / 0.75 = 13.33,
                    ' which becomes 14.
                    horasModulo = Math.Ceiling(carHorr / valorTempoLetivo)
                End If

                ' The last module takes whatever is left, so the offer's modules add up to
                ' cargaDisciplina. For example, with three 10-hour modules at 0.75, the first two
                ' get 14 each and the last gets 40 - 28 = 12 instead of 14. If the earlier modules
                ' already reach the total exactly, the last one gets 0.
                If iModulo = numVezesModulos Then
                    If TemposTotalModulo <> cargaDisciplina Then
                        horasModulo = Math.Round(cargaDisciplina - TemposTotalModulo, 0)
                    Else
                        horasModulo = 0
                    End If
                End If

                TemposTotalModulo += horasModulo
                iModulo += 1

                ' Replace swaps a comma decimal separator from the current culture for the dot
                ' that SQL expects.
                strSql &= "UPDATE M_DistribuicaoModulo SET CargaHorariaTempos = " & Replace(horasModulo, ",", ".") & " WHERE (PK_DistribuicaoModulo = " & idModulo & "); "
            Next
            ' An offer whose modules were all skipped leaves the string empty, so no call is made
            ' for it.
            If strSql <> "" Then Actualizacoes_Funcoes.ExecuteSQL(strConn, strSql)
        Next

    End Sub

    ''' <summary>
    ''' Actualiza o IBAN na tabela de identificação default
    ''' </summary>
    ''' <param name="cnnIdent"></param>
    ''' <remarks></remarks>
    Public Shared Sub AtualizaIban(ByVal cnnIdent As String)
        Dim strSQL As String = ""

        ' Builds the IBAN by putting 'PT50' in front of the NIB with its dots and hyphens removed.
        ' For example, '1234.5678-90' becomes 'PT501234567890'. Rows with a null or empty NIB are
        ' not touched, while an IBAN already present on any other row is overwritten. This routine
        ' receives the identification connection string directly rather than a provider name.
        strSQL = "UPDATE i_identaluno SET IBAN = 'PT50' + REPLACE(REPLACE(NIB, '.', ''), '-', '') WHERE (NIB IS NOT NULL) AND (NIB <> '')"
        Actualizacoes_Funcoes.ExecuteSQL(cnnIdent, strSQL)
    End Sub
End Class
