' Imports evaluations from a spreadsheet into the enrolment-module records of one class. The
' constructor loads the class's enrolment modules and builds two lookups: UFCD code to UFCD id,
' and process number to student id. Import reads the first sheet and matches each row to a student
' and module through those lookups. For each match it writes the date, the grade and the certified
' flag. Import relies on the state the constructor fills.
Imports System.IO
Imports ManageExcel
Imports InovarDal
Imports MilaLia.Core
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions
Public Class ImportacaoAvaliacoes


    ''' <summary>
    ''' One enrolment-module row of the class; CodigoDesignativo comes from the left-joined
    ''' C_Modulo, so it is null when the row has no matching school module.
    ''' </summary>
    Public Class EstruturaTurma
        Public Property IdMatriculaModulo As Integer
        Public Property IdModuloUFCD As Integer
        Public Property CodigoDesignativo As String
        Public Property IdAluno As Integer
    End Class
    ''' <summary>
    ''' One spreadsheet row kept as text; Data holds the date re-formatted as zero-padded
    ''' day/month/year, or Nothing when column 2 did not parse.
    ''' </summary>
    Public Class InfoToImport
        Public Property Processo As String
        Public Property CDUFCD As String
        Public Property Data As String
        Public Property Avaliacao As String
    End Class

    Private estrutura As List(Of EstruturaTurma)
    Private dicUFCDsIdUFCD As Dictionary(Of String, Integer)
    Private dicProcessoIdAluno As Dictionary(Of Integer, Integer)

    Sub New(idTurma As Integer)
        estrutura = MilaLia.Core.SQL.Q(MilaLia.Core.[Shared].BdItem.EFA, "select mm.Id IdMatriculaModulo, CodigoDesignativo, IdModuloUFCD, IdAluno from EFA_Matricula m " &
                                                             " join EFA_MatriculaModulo mm on m.Id = mm.IdMatricula" &
                                                             " left join C_Modulo on mm.IdModuloEscolar = Pk_Modulo where m.IdTurma = @idTurma",
                                                             MilaLia.Core.SQL.Parameter("idTurma", idTurma)).ToTypedList(Of EstruturaTurma)()


        ' Only positive UFCD ids are looked up, so the code dictionary covers only rows linked to
        ' a UFCD.
        Dim DistinctUFCDs As IEnumerable(Of Integer) = (From x As EstruturaTurma In estrutura.FindAll(Function(x) x.IdModuloUFCD > 0) Select x.IdModuloUFCD).Distinct
        ' Keyed by UFCD code with the UFCD primary key as value, so Import can turn the code typed
        ' in the sheet into an IdModuloUFCD.
        dicUFCDsIdUFCD = DALMISI.DB.Select(DALMISI.Cursos_Ufcd.Columns.Ufcd, DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(DistinctUFCDs).ExecuteDataSet.Tables(0).ToDictionary(Of String, Integer)(DALMISI.Cursos_Ufcd.Columns.Ufcd, DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd)

        Dim DistinctAlunos As List(Of Integer) = (From x As EstruturaTurma In estrutura Select x.IdAluno).Distinct.ToList

        ' Keyed by process number with the student id as value, the reverse of the column order in
        ' the select, so sheet rows can be mapped to students.
        dicProcessoIdAluno = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.NumeroProcesso).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(DistinctAlunos).ExecuteDataSet.Tables(0).ToDictionary(Of Integer, Integer)(DALIDENT.IdentAluno.Columns.NumeroProcesso, DALIDENT.IdentAluno.Columns.Pk_IdentAluno)

    End Sub

    Public Function Import(ficheiro As String) As Integer

        Dim infoImport As New List(Of InfoToImport)
        Dim count_ok As Integer = 0

        Dim dt As DataTable = Nothing

        Try

            ' Any failure opening or reading the file makes Import return 0, the same result as a
            ' file with nothing to import.
            Using fs As FileStream = File.OpenRead(ficheiro)
                dt = ManageExcel.Extensions.ExportFirstSheetToDataTable(fs, False)
            End Using

        Catch ex As Exception
            Return 0
        End Try

        If dt Is Nothing Then Return 0
        ' Starts at 1 so the first sheet row, read without headers, is skipped as a heading; a
        ' sheet of 11 rows yields 10 records.
        For x As Integer = 1 To dt.Rows.Count - 1
            Dim r As DataRow = dt.Rows(x)
            Dim dr As New InfoToImport()
            dr.Processo = r.Try(Of String)(0, "")
            dr.CDUFCD = r.Try(Of String)(1, "")
            Dim dataAval As DateTime

            ' An unparsable date leaves Data as Nothing, which IsDate later rejects, so that row
            ' is dropped without notice.
            If Date.TryParse(Convert.ToString(r(2)), dataAval) Then
                dr.Data = dataAval.To_ddmmyyyy_ZeroPadded()
            End If

            dr.Avaliacao = r.Try(Of String)(3, "")


            infoImport.Add(dr)
        Next

        For Each info In infoImport


            ' Non-numeric process numbers and students outside the class are ignored.
            If IsNumeric(info.Processo) Then

                If dicProcessoIdAluno.ContainsKey(CInt(info.Processo)) Then

                    Dim idAluno As Integer = dicProcessoIdAluno(CInt(info.Processo))

                    Dim UFCD As String = info.CDUFCD

                    ' First match attempt: this student's school module whose designative code
                    ' equals the trimmed sheet code.
                    Dim ufcdInEst = estrutura.Find(Function(x As EstruturaTurma) x.CodigoDesignativo = UFCD.Trim And x.IdModuloUFCD = 0 AndAlso x.IdAluno = idAluno)

                    If ufcdInEst IsNot Nothing Then
                        If IsDate(info.Data) Then
                            Dim mm = DataAcessFactorys.EFAFactory.GetMatriculaModuloById(ufcdInEst.IdMatriculaModulo)
                            ' Records already marked Habilitacao are left untouched and not
                            ' counted.
                            If mm.Habilitacao Then Continue For
                            mm.Data = CDate(info.Data)
                            mm.Avaliacao = info.Avaliacao
                            mm.Cerificado = True
                            ' Each record is saved on its own, so earlier saves stay even if a
                            ' later one throws.
                            DataAcessFactorys.EFAFactory.Save(mm)
                            count_ok += 1
                        End If
                    Else
                        ' Nao encontrei o modulo em UFCDs, vou tentar pelo nome


                        If dicUFCDsIdUFCD.ContainsKey(info.CDUFCD) Then
                            ' Fallback: the untrimmed sheet code must be a dictionary key, then
                            ' the student's row with no designative code and that UFCD id is
                            ' updated the same way.
                            Dim ufcdNome As EstruturaTurma = estrutura.Find(Function(x As EstruturaTurma) String.IsNullOrEmpty(x.CodigoDesignativo) And x.IdModuloUFCD = dicUFCDsIdUFCD(UFCD) AndAlso x.IdAluno = idAluno)
                            If ufcdNome IsNot Nothing Then

                                If IsDate(info.Data) Then
                                    Dim mm = DataAcessFactorys.EFAFactory.GetMatriculaModuloById(ufcdNome.IdMatriculaModulo)
                                    If mm.Habilitacao Then Continue For
                                    mm.Data = CDate(info.Data)
                                    mm.Avaliacao = info.Avaliacao
                                    mm.Cerificado = True
                                    DataAcessFactorys.EFAFactory.Save(mm)
                                    count_ok += 1
                                End If

                            End If
                        End If

                    End If

                End If
            End If

        Next

        ' Number of records saved; skipped, protected or unmatched rows are not counted.
        Return count_ok

    End Function

End Class
