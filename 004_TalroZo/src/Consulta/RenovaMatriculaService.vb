' Reads, assembles and saves the yearly enrolment renewal record, with its guardian data, its
' choices of disciplines and the lists the form offers for those choices. Most lookups find the
' RenovacaoMatricula row by the enrolment key, the school id and the academic year.
' GetValoresGeraisDTO or GetValoresDTOAluno9Repetente builds the DTO, with defaults when no row
' exists. GetValores2Ciclo, GetAreaCurriculareLEII and GeTNomeEE take that DTO and overwrite some
' of its fields. SaveDadosRenovacaoMatricula writes the DTO back and returns the row's key. The
' option lists are dictionaries keyed by id, so a repeated id keeps the last description read.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DTOConsultas
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Namespace Consulta
''' <summary>
''' Holds no state; each method runs its own queries, so results reflect the database at the moment
''' of the call.
''' </summary>
Public Class RenovaMatriculaService
       

    ''' <summary>
    ''' The academic year is matched as text: anoturma 7 becomes "7º" before it is compared with
    ''' AnoCurricular.
    ''' </summary>
    Public Function GetDataInicioFIm(anoturma As Integer, anolectivo As Integer) As KeyValuePair(Of String, String)
        Dim valor = New KeyValuePair(Of String, String)()
        Dim anocurricular As String = anoturma & "º"
        Dim dt As DataTable = DB.Select(EpocasMatriculaElectronica.Columns.DataInicio, EpocasMatriculaElectronica.Columns.DataFim).From(EpocasMatriculaElectronica.Schema).Where(EpocasMatriculaElectronica.Columns.AnoCurricular).IsEqualTo(anocurricular).And(EpocasMatriculaElectronica.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet().Tables(0)
        ' When several periods match, each row overwrites valor, so the last row returned wins.
        ' With no rows, the default pair is returned, with Nothing as both key and value.
        For Each row As DataRow In dt.Rows
            Dim inicio As String = ""
            ' A null start or end date becomes an empty string, so callers get "" rather than
            ' DBNull.
            If (row(EpocasMatriculaElectronica.Columns.DataInicio) Is DBNull.Value) Then
                inicio = ""
            Else
                inicio = CStr(row(EpocasMatriculaElectronica.Columns.DataInicio))
            End If

            Dim fim As String = ""
            If (row(EpocasMatriculaElectronica.Columns.DataFim) Is DBNull.Value) Then
                fim = ""
            Else
                fim = CStr(row(EpocasMatriculaElectronica.Columns.DataFim))
            End If

            valor = New KeyValuePair(Of String, String)(inicio, fim)
        Next
        Return valor
    End Function

    Public Function GetListaTiposEncEd() As Dictionary(Of Int32, String)
        Dim lst = New Dictionary(Of Int32, String)()
        ' Reads every kinship row without a filter. Each row's id maps to its text, and an id that
        ' cannot be read falls back to 0.
        Dim tidents As DataSet = DALMISI.DB.Select(DALMISI.Parentesco_Misi.Columns.Id, DALMISI.Parentesco_Misi.Columns.Parentesco).From(DALMISI.Parentesco_Misi.Schema).ExecuteDataSet()
        For Each item As DataRow In tidents.Tables(0).Rows
            Dim id As Int32 = item.Try(DALMISI.Parentesco_Misi.Columns.Id, 0)
            Dim descricao As String = item.Try(DALMISI.Parentesco_Misi.Columns.Parentesco)
            lst(id) = descricao
        Next
        Return lst

    End Function

    ''' <summary>
    ''' Fills the guardian fields of the passed DTO by mutating it; only the Case 0 branch uses
    ''' pkmatricula. idtipo picks the source: 0 for the enrolment's own guardian, 1 for the father's
    ''' data on the student record, 2 for the mother's, and anything else clears the fields.
    ''' </summary>
    Public Sub GeTNomeEE(pkmatricula As Integer, pkAluno As Integer, idtipo As Integer, idescola As Integer, ByRef RM As DTORenovacaoMatricula, ByVal anoLectivo As Integer)

        Select Case idtipo
            Case 0
                ' Reads only the guardian foreign key of the enrolment, then loads the full
                ' guardian record by that id.
                Dim matricula As Matricula = DB.Select(Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkmatricula).ExecuteSingle(Of Matricula)()
                Dim idEE = matricula.Fk_EncarregadoEducacao

                Dim EE As New DALIDENT.EncarregadoEducacao(idEE)
                RM.FK_EncarregadoEducacao = idEE
                RM.NomeEE = EE.Nome
                RM.Morada = EE.Residencia
                RM.IDCodigoPostal = EE.Fk_CodigoPostal
                ' TipoEE comes from the guardian record here, while the other branches store
                ' idtipo itself.
                RM.TipoEE = EE.Tipo
                RM.Telefone = EE.Telefone
                RM.Telemovel = EE.Telemovel
                RM.IdTipoDoc = EE.IdTipoDoc
                RM.NumDoc = EE.DocIdent
                RM.Sexo = EE.Sexo
                RM.DataNascimento = EE.DataNascimento
            Case 1
                ' FK_EncarregadoEducacao is left untouched on this path and in Case 2, so it keeps
                ' whatever the DTO already held.
                Dim Aluno As New DALIDENT.IdentAluno(pkAluno)
                RM.NomeEE = Aluno.Pai
                RM.Morada = Aluno.Residencia
                ' Telefone and Telemovel both receive the father's mobile number, since the
                ' student record is read for only that one number.
                RM.Telefone = Aluno.Telemovel_Pai
                ' The student's postal code is optional; 0 stands in when it has no value. For
                ' example, a student without a postal code gives IDCodigoPostal = 0.
                RM.IDCodigoPostal = If(Aluno.Id_Codigo_PostalHasValue, Aluno.Id_Codigo_Postal, 0)
                RM.TipoEE = idtipo
                RM.Telemovel = Aluno.Telemovel_Pai
                RM.IdTipoDoc = Aluno.IdTipoDocPai
                RM.NumDoc = Aluno.DocIdent_Pai
                RM.Sexo = Aluno.SexoPai
                RM.DataNascimento = Aluno.DataNascimento_Pai

            Case 2
                Dim Aluno As New DALIDENT.IdentAluno(pkAluno)
                RM.NomeEE = Aluno.Mae
                RM.Morada = Aluno.Residencia
                RM.Telefone = Aluno.Telemovel_Mae
                RM.Telemovel = Aluno.Telemovel_Mae
                RM.IdTipoDoc = Aluno.IdTipoDocMae
                RM.NumDoc = Aluno.DocIdent_Mae
                RM.Sexo = Aluno.SexoMae
                RM.DataNascimento = Aluno.DataNascimento_Mae
                RM.IDCodigoPostal = If(Aluno.Id_Codigo_PostalHasValue, Aluno.Id_Codigo_Postal, 0)
                RM.TipoEE = idtipo
            Case Else
                RM.TipoEE = idtipo
                RM.Telefone = ""
                RM.NomeEE = ""
                RM.Morada = ""
                RM.IDCodigoPostal = 0
                RM.Telemovel = ""
                RM.IdTipoDoc = 0
                RM.NumDoc = ""
                ' Any other idtipo resets the fields to fixed defaults: empty strings, 0 ids, "F"
                ' and 1900-01-01. These are the same placeholder values that the empty DTO
                ' constructors below use.
                RM.Sexo = "F"
                RM.DataNascimento = New DateTime(1900, 1, 1)

        End Select

    End Sub

    ''' <summary>
    ''' Runs after saving to read back the key of the row stored under this enrolment, school and
    ''' year.
    ''' </summary>
    Public Function ActualizarPKRenovacao(pkMatricula As Integer, idEscola As Integer, anoLectivo As Integer) As Integer
        'Retornar PK renovacao após gravação
        Return DB.Select(RenovacaoMatricula.Columns.Pk_RenovacaoMatricula).From(RenovacaoMatricula.Schema).Where(RenovacaoMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(RenovacaoMatricula.Columns.IDEscola).IsEqualTo(idEscola).And(RenovacaoMatricula.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteScalar(Of Integer)()
       
    End Function

    ''' <summary>
    ''' Builds the general DTO. A new record is built from the current enrolment, while an existing
    ''' one is loaded from the stored renewal.
    ''' </summary>
    Public Function GetValoresGeraisDTO(pkMatricula As Integer, idEscola As Integer, anoLectivo As Integer) As DTORenovacaoMatricula

        Dim renovacao As RenovacaoMatricula = DB.[Select]() _
            .From(RenovacaoMatricula.Schema) _
            .Where(RenovacaoMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
            .And(RenovacaoMatricula.Columns.IDEscola).IsEqualTo(idEscola) _
            .And(RenovacaoMatricula.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .ExecuteSingle(Of RenovacaoMatricula)()

        Dim mat As New Matricula(pkMatricula)

        ' The school year comes from the level's Designacao when it is numeric: "8" gives 8, and a
        ' non-numeric label leaves 0.
        Dim noano As New DALIDENT.NomeAnoEscolar(mat.Fk_Nivel)
        Dim anoescolaridade As Integer = 0
        If IsNumeric(noano.Designacao) Then
            anoescolaridade = CInt(noano.Designacao)
        End If

        Dim dt As DateTime = New DateTime(1900, 1, 1)
        If renovacao Is Nothing Then

            ' There is no saved renewal, so every field takes its placeholder: key 0, Transita
            ' False, empty strings, 1900-01-01 dates and EMRStatus.NaoEscolheu.
            Return New DTORenovacaoMatricula(0, pkMatricula, anoLectivo, anoescolaridade, False, 0, 0, "", "", 0, "", "", 0, "", New DateTime(1900, 1, 1), "", EMRStatus.NaoEscolheu, "", 0, 0, 0, "", False, "", "", "", "", dt, dt, 0, "", False, "", "", "", "", False, "", 0, 0, "")

        Else  'Carregar renovação já existente

            ' AnoTurma comes from the stored row, not from the enrolment's level. EMR, EMRDesc
            ' ("0"), Lei, Leii and IDAreaCurricular are set to neutral values here, so
            ' GetValores2Ciclo and GetAreaCurriculareLEII must be called to load the saved
            ' choices.
            Return New DTORenovacaoMatricula(renovacao.Pk_RenovacaoMatricula, pkMatricula, anoLectivo, renovacao.AnoTurma, renovacao.Transita, renovacao.Fk_EncarregadoEducacao, renovacao.TipoEE, renovacao.NomeEE, renovacao.Morada, renovacao.IDCodigoPostal, renovacao.Telefone, renovacao.Telemovel, renovacao.IdTipoIdentificacao, renovacao.NumIdentificacao, renovacao.DataNascimento, renovacao.Sexo, EMRStatus.NaoEscolheu, "0", 0, 0, 0, _
             "", renovacao.MudarEscola, renovacao.MudarEscola1, renovacao.MudarEscola2, renovacao.MudarEscola3, renovacao.MudarEscola4, renovacao.CreatedOn, renovacao.ModifiedOn, renovacao.IdOfertaComplementar, renovacao.MudarEscola5, renovacao.TemIrmaosNasEscolasPretendidas, renovacao.NomeEscolaIrmaoFrequenta, renovacao.NomeIrmao, renovacao.AnoEscolaridadeIrmao, renovacao.IdadeIrmao, renovacao.MoralNaEscolaPretendida, renovacao.NomeMoralNaEscolaPretendida, renovacao.LEIEscolaPretendida, renovacao.LEIIEscolaPretendida, renovacao.Observacoes)

        End If


    End Function

    ''' <summary>
    ''' Adds the saved moral-subject status, its description and the first foreign language to a DTO
    ''' that already exists. With no row, the DTO is returned unchanged.
    ''' </summary>
    Public Function GetValores2Ciclo(pkMatricula As Integer, idEscola As Integer, anoLectivo As Integer, RM As DTORenovacaoMatricula) As DTORenovacaoMatricula

        Dim renovacao As RenovacaoMatricula = DB.[Select](RenovacaoMatricula.Columns.EMRStatus, RenovacaoMatricula.Columns.EMRDesc, RenovacaoMatricula.Columns.Lei) _
        .From(RenovacaoMatricula.Schema) _
        .Where(RenovacaoMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
        .And(RenovacaoMatricula.Columns.IDEscola).IsEqualTo(idEscola) _
        .And(RenovacaoMatricula.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
        .ExecuteSingle(Of RenovacaoMatricula)()

        If renovacao Is Nothing Then

            'Devolver o DTO passado com dados que tenham sido carregados
            Return RM
        Else
            ' The stored integer is cast straight to EMRStatus, so it must hold one of the enum's
            ' values.
            RM.EMR = CType(renovacao.EMRStatus, EMRStatus)
            RM.EMRDesc = renovacao.EMRDesc
            RM.LEI = renovacao.Lei
            Return RM
        End If

    End Function

    ''' <summary>
    ''' Lists the disciplines in option groups 21, 22 and 25 that are active in the matrix, for
    ''' courses at Fk_NivelEnsino 3. GetLEIouLEIIAluno uses the same group set when leI is True.
    ''' </summary>
    Public Function GetListaLinguasEstrangeirasI() As Dictionary(Of Int32, String)

        Dim lst = New Dictionary(Of Int32, String)()

        Dim DS As DataSet = DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso).From(Disciplina.Schema).
        InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
        InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
        Where(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).In(21, 22, 25).
        And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).
        And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(3).ExecuteDataSet()

        ' The join can return the same discipline for several courses, and the dictionary keeps
        ' one entry per id.
        For Each item As DataRow In DS.Tables(0).Rows
            Dim id As Int32 = item.Try(Disciplina.Columns.Pk_Disciplina, 0)
            Dim descricao As String = item.Try(Disciplina.Columns.NomeExtenso)
            lst(id) = descricao

        Next

        Return lst

    End Function

    ''' <summary>
    ''' Same as the list above, but for groups 23, 24 and 26 at Fk_NivelEnsino 4. GetLEIouLEIIAluno
    ''' uses this group set when leI is False.
    ''' </summary>
    Public Function GetListaLinguasEstrangeirasII() As Dictionary(Of Int32, String)

        Dim lst = New Dictionary(Of Int32, String)()

        Dim DS As DataSet = DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso).From(Disciplina.Schema).
        InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
        InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
        Where(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).In(23, 24, 26).
        And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).
        And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(4).ExecuteDataSet()

        For Each item As DataRow In DS.Tables(0).Rows
            Dim id As Int32 = item.Try(Disciplina.Columns.Pk_Disciplina, 0)
            Dim descricao As String = item.Try(Disciplina.Columns.NomeExtenso)
            lst(id) = descricao

        Next

        Return lst

    End Function

    ''' <summary>
    ''' Finds the discipline the student is enrolled in for the chosen language group. The path goes
    ''' from enrolment line to shift offer, to curricular offer, to matrix, and keeps only lines
    ''' with Fk_SituacaoMatricula 1.
    ''' </summary>
    Public Function GetLEIouLEIIAluno(pkmatricula As Integer, leI As Boolean) As Integer
        ' Maps the flag to its group set: True gives {21,22,25} and False gives {23,24,26}. Both
        ' dictionary keys always exist, so the lookup cannot fail.
        Dim diLEI As New Dictionary(Of Boolean, integer())
        diLEI(true) = New Integer(){21,22,25}
        diLEI(False) = New Integer(){23,24,26}
        ' ExecuteScalar keeps only the first Fk_Disciplina of the result, so a student matching
        ' several disciplines in the group gets one of them.
        Return DB.Select("DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina).From(MatrizCurricular.Schema).
            InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
            InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
            InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
            Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkmatricula).And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).in(CType(diLEI(leI), IEnumerable)).
            And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1).
            ExecuteScalar(Of Integer)()
    End Function

    ''' <summary>
    ''' Follows the enrolment's class to its curricular offers, their matrix and then the course.
    ''' ExecuteScalar returns the first column of the first row, which is Pk_Curso; DecretoLei is
    ''' selected but not returned.
    ''' </summary>
    Public Function GetACAluno(pkmatricula As Integer) As Integer
        Return DB.Select("DISTINCT " & Curso.Columns.Pk_Curso, Curso.Columns.DecretoLei).From(Matricula.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
            Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkmatricula).ExecuteScalar(Of Integer)()
    End Function

    ''' <summary>
    ''' Reads every discipline offered in the academic year, then keeps those flagged for the target
    ''' year. The target year is anoturma + 1 when transita is True, and anoturma itself when it is
    ''' False.
    ''' </summary>
    Public Function GetListaAreaCurricular(panolectivo As Int32, anoturma As Int32, transita As Boolean) As Dictionary(Of Int32, String)

        Dim lstAreaCurricular As New Dictionary(Of Int32, String)()

        Dim ds As DataTable = DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                        DisciplinasOfertaEscola.Columns.Uso7Ano, DisciplinasOfertaEscola.Columns.Uso8Ano,
                                        DisciplinasOfertaEscola.Columns.Uso9Ano).From(DALENSINOBASICO.Disciplina.Schema).
            InnerJoin(DisciplinasOfertaEscola.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
            Where(DisciplinasOfertaEscola.Columns.AnoLectivo).IsEqualTo(panolectivo).ExecuteDataSet.Tables(0)

        For Each item As DataRow In ds.Rows
            Dim usa9ano As Boolean = item.Try(Of Boolean)(DisciplinasOfertaEscola.Columns.Uso9Ano, False)
            ' Target year 7: a 6th-year student who passes, or a 7th-year student who stays. For
            ' example, anoturma 6 with transita True reads Uso7Ano.
            If (anoturma = 6 AndAlso transita = True) OrElse (anoturma = 7 AndAlso transita = False) Then
                If item.Try(Of Boolean)(DisciplinasOfertaEscola.Columns.Uso7Ano, False) Then
                    lstAreaCurricular(item.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = item.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
                End If
            ElseIf (anoturma = 7 AndAlso transita = True) OrElse (anoturma = 8 And transita = False) Then
                If item.Try(Of Boolean)(DisciplinasOfertaEscola.Columns.Uso8Ano, False) Then
                    lstAreaCurricular(item.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = item.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
                End If
            ElseIf (anoturma = 8 AndAlso transita = True) OrElse (anoturma = 9 And transita = False) Then
                If usa9ano Then
                    lstAreaCurricular(item.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = item.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
                End If
            End If
        Next

        Return lstAreaCurricular

    End Function

    ''' <summary>
    ''' Uses the same year mapping as GetListaAreaCurricular, but checks the complementary-offer
    ''' flags Uso7AnoComp, Uso8AnoComp and Uso9AnoComp. Here a missing name becomes "".
    ''' </summary>
    Public Function GetListaOfertaComplementar(panolectivo As Int32, anoturma As Int32, transita As Boolean) As Dictionary(Of Int32, String)
        Dim lstofertacompelemtar = New Dictionary(Of Int32, String)()

        Dim ds As DataTable = DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, DisciplinasOfertaEscola.Columns.Uso7AnoComp,
                                        DisciplinasOfertaEscola.Columns.Uso8AnoComp, DisciplinasOfertaEscola.Columns.Uso9AnoComp).From(DALENSINOBASICO.Disciplina.Schema).
            InnerJoin(DisciplinasOfertaEscola.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
            Where(DisciplinasOfertaEscola.Columns.AnoLectivo).IsEqualTo(panolectivo).ExecuteDataSet.Tables(0)


        For Each item As DataRow In ds.Rows


            If (anoturma = 6 AndAlso transita = True) OrElse (anoturma = 7 AndAlso transita = False) Then
                If item.Try(Of Boolean)(DisciplinasOfertaEscola.Columns.Uso7AnoComp, False) Then
                    lstofertacompelemtar(item.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = item.Try(Of String)(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, "")
                End If
            ElseIf (anoturma = 7 AndAlso transita = True) OrElse (anoturma = 8 And transita = False) Then
                If item.Try(Of Boolean)(DisciplinasOfertaEscola.Columns.Uso8AnoComp, False) Then
                    lstofertacompelemtar(item.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = item.Try(Of String)(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, "")
                End If
            ElseIf (anoturma = 8 AndAlso transita = True) OrElse (anoturma = 9 And transita = False) Then
                If item.Try(Of Boolean)(DisciplinasOfertaEscola.Columns.Uso9AnoComp, False) Then
                    lstofertacompelemtar(item.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = item.Try(Of String)(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, "")
                End If
            End If
        Next

        Return lstofertacompelemtar
    End Function

    ''' <summary>
    ''' Adds the saved curricular area and second foreign language to the DTO. Each one is copied
    ''' only when the stored column has a value, so a null keeps what the DTO already held.
    ''' </summary>
    Public Function GetAreaCurriculareLEII(pkMatricula As Integer, idEscola As Integer, anoLectivo As Integer, RM As DTORenovacaoMatricula) As DTORenovacaoMatricula
        Dim renovacao As RenovacaoMatricula = DB.[Select](RenovacaoMatricula.Columns.IDAreaCurricular, RenovacaoMatricula.Columns.Leii).From(RenovacaoMatricula.Schema) _
                .Where(RenovacaoMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(RenovacaoMatricula.Columns.IDEscola).IsEqualTo(idEscola) _
                .And(RenovacaoMatricula.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .ExecuteSingle(Of RenovacaoMatricula)()

        If renovacao Is Nothing Then

            'Devolver o DTO passado com dados que tenham sido carregados
            Return RM
        Else
            If (renovacao.IDAreaCurricularHasValue) Then
                RM.IDAreaCurricular = renovacao.IDAreaCurricular
            End If
            If renovacao.LeiiHasValue Then
                RM.LEII = renovacao.Leii
            End If
           
            Return RM
        End If

    End Function

    ''' <summary>
    ''' Works like GetValoresGeraisDTO, but loads every choice from an existing row in one step:
    ''' EMR, EMRDesc, Lei, Leii and IDAreaCurricular.
    ''' </summary>
    Public Function GetValoresDTOAluno9Repetente(pkmatricula As Integer, idEscola As Integer, anolectivo As Integer) As DTORenovacaoMatricula

        Dim renovacao As RenovacaoMatricula = DB.[Select]() _
            .From(RenovacaoMatricula.Schema) _
            .Where(RenovacaoMatricula.Columns.Fk_Matricula).IsEqualTo(pkmatricula) _
            .And(RenovacaoMatricula.Columns.IDEscola).IsEqualTo(idEscola) _
            .And(RenovacaoMatricula.Columns.AnoLectivo).IsEqualTo(anolectivo) _
            .ExecuteSingle(Of RenovacaoMatricula)()


        Dim mat As New Matricula(pkmatricula)

        Dim noano As New DALIDENT.NomeAnoEscolar(mat.Fk_Nivel)
        ' This path needs a numeric Designacao, because CInt is applied without the IsNumeric
        ' check that GetValoresGeraisDTO uses.
        Dim anoescolaridade As Integer = CInt(noano.Designacao)
        Dim dt As New DateTime(1900, 1, 1)

        If renovacao Is Nothing Then

            Return New DTORenovacaoMatricula(0, pkmatricula, anolectivo, anoescolaridade, False, 0, 0, "", "", 0, "", "", 0, "", New DateTime(1900, 1, 1), "", EMRStatus.NaoEscolheu, "", 0, 0, 0, "", False, "", "", "", "", dt, dt, 0, "", False, "", "", "", "", False, "", 0, 0, "")

        Else  'Carregar renovação já existente

            ' A null IdOfertaComplementar becomes 0. AreaCurricularDesc is passed as "" and is not
            ' loaded.
            Return New DTORenovacaoMatricula(renovacao.Pk_RenovacaoMatricula, pkmatricula, anolectivo, renovacao.AnoTurma, renovacao.Transita, renovacao.Fk_EncarregadoEducacao, renovacao.TipoEE, renovacao.NomeEE, renovacao.Morada, renovacao.IDCodigoPostal, renovacao.Telefone, renovacao.Telemovel, renovacao.IdTipoIdentificacao, renovacao.NumIdentificacao, renovacao.DataNascimento, renovacao.Sexo, CType(renovacao.EMRStatus, EMRStatus), renovacao.EMRDesc, renovacao.Lei, renovacao.Leii, renovacao.IDAreaCurricular, "", renovacao.MudarEscola, renovacao.MudarEscola1, renovacao.MudarEscola2, renovacao.MudarEscola3, renovacao.MudarEscola4, renovacao.CreatedOn, renovacao.ModifiedOn, If(renovacao.IdOfertaComplementarHasValue, renovacao.IdOfertaComplementar, 0), renovacao.MudarEscola5, renovacao.TemIrmaosNasEscolasPretendidas, renovacao.NomeEscolaIrmaoFrequenta, renovacao.NomeIrmao, renovacao.AnoEscolaridadeIrmao, renovacao.IdadeIrmao, renovacao.MoralNaEscolaPretendida, renovacao.NomeMoralNaEscolaPretendida, renovacao.LEIEscolaPretendida, renovacao.LEIIEscolaPretendida, renovacao.Observacoes)

        End If

    End Function

    ''' <summary>
    ''' Copies the DTO onto the entity loaded by PK_Renovacao, then saves it. The enrolment and
    ''' school come from the parameters, not from the DTO.
    ''' </summary>
    Public Function SaveDadosRenovacaoMatricula(RM As DTORenovacaoMatricula, idescola As Integer, pkmatricula As Integer, userAndIP As String) As Integer
        Dim rm1 = New RenovacaoMatricula(RM.PK_Renovacao)
        rm1.Transita = RM.Transita
        rm1.Fk_Matricula = pkmatricula
        rm1.IDEscola = idescola
        rm1.AnoLectivo = RM.AnoLectivo
        rm1.AnoTurma = RM.AnoTurma
        ' The guardian's name, address, phones, document, sex and birth date held in the DTO are
        ' not copied to the entity in this method; only the guardian foreign key is.
        rm1.Fk_EncarregadoEducacao = RM.FK_EncarregadoEducacao
        rm1.EMRStatus = CInt(RM.EMR)
        rm1.EMRDesc = RM.EMRDesc
        rm1.Lei = RM.LEI
        rm1.Leii = RM.LEII
        rm1.IDAreaCurricular = RM.IDAreaCurricular
        rm1.IdOfertaComplementar = RM.IDOfertaComplementar
        rm1.MudarEscola = RM.MudarEscola
        rm1.MudarEscola1 = RM.MudarEscola1
        rm1.MudarEscola2 = RM.MudarEscola2
        rm1.MudarEscola3 = RM.MudarEscola3
        rm1.MudarEscola4 = RM.MudarEscola4
        rm1.MudarEscola5 = RM.MudarEscola5
        rm1.TemIrmaosNasEscolasPretendidas = RM.TemIrmaosNaEscola
        rm1.NomeEscolaIrmaoFrequenta = RM.EscolaIrmao
        rm1.NomeIrmao = RM.NomeIrmao
        rm1.AnoEscolaridadeIrmao = RM.AnoEscolaridadeIrmao
        rm1.IdadeIrmao = RM.IdadeIrmao
        rm1.LEIEscolaPretendida = RM.MudarEscola_LEI
        rm1.LEIIEscolaPretendida = RM.MudarEscola_LEII
        rm1.MoralNaEscolaPretendida = RM.MudarEscola_Moral
        rm1.NomeMoralNaEscolaPretendida = RM.MudarEscola_MoralNome
        rm1.Observacoes = RM.Obs
        ' The audit text passed to Save is cut to its first 50 characters, so a 60-character
        ' user-and-IP string keeps characters 1 to 50.
        rm1.Save(Left(userAndIP, 50))
        ' Returns the key the entity holds after Save. ActualizarPKRenovacao can also find this
        ' key by enrolment, school and year.
        Return rm1.Pk_RenovacaoMatricula
    End Function

    Public Function DaNomeDisciplinaPorID(iddisc As Integer) As String
        Dim disc As New Disciplina(iddisc)
        Return disc.NomeExtenso
    End Function

    ''' <summary>
    ''' Returns exactly two dates, in a fixed order: index 0 is CreatedOn and index 1 is ModifiedOn.
    ''' </summary>
    Public Function GetNovaDataAlteracao(pkrenovacao As Integer) As List(Of DateTime)
        Dim renovacaoMatricula As New RenovacaoMatricula(pkrenovacao)
        Dim datas As New List(Of DateTime)
        datas.Add(renovacaoMatricula.CreatedOn)
        datas.Add(renovacaoMatricula.ModifiedOn)
        Return datas
    End Function
    Public Function VerificarSeAlunoPediuMoralNaMatriculaElectronica(pkMatricula As Integer) As Boolean
        ' Delegates to the batch version with a one-item list. The enrolment must have a matching
        ' renovation row, because First raises InvalidOperationException on an empty dictionary.
        Return VerificarSeAlunoPediuMoralNaMatriculaElectronica({pkMatricula}).First().Value = EMRStatus.Sim
    End Function
    ''' <summary>
    ''' Maps each enrolment key to its saved moral-subject status. Enrolments with no matching
    ''' renovation row are absent from the result.
    ''' </summary>
    Public Function VerificarSeAlunoPediuMoralNaMatriculaElectronica(pksMatricula As IEnumerable(Of Integer)) As Dictionary(Of Integer, EMRStatus)
        Dim response = New Dictionary(Of Integer, EMRStatus)

        ' The renewal must belong to the same academic year as the enrolment's class, since the
        ' first join is on AnoLectivo. The second join ties the renewal to the enrolment itself.
        ' The IN list is built from pksMatricula by UtilService.BuildIN.
        Using DT = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "SELECT " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " PK_Matricula, " & DALENSINOBASICO.RenovacaoMatricula.EMRStatusColumn.QualifiedName & " Moral" &
                                                        " FROM " & DALENSINOBASICO.Tables.RenovacaoMatricula &
                                                        " JOIN " & DALENSINOBASICO.Tables.Turma & " ON " &
                                                       DALENSINOBASICO.RenovacaoMatricula.AnoLectivoColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " &
                                                       DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " AND " &
                                                        DALENSINOBASICO.RenovacaoMatricula.Fk_MatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName &
                                                        " WHERE " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(pksMatricula, ""), SQL.EmptyParam)
            For Each row As DataRow In DT.Rows
                ' A null or unreadable status becomes NaoEscolheu. If an enrolment appears in
                ' several rows, the last one read wins.
                response(row.Try("PK_Matricula", 0)) = row.Try(Of EMRStatus)("Moral", EMRStatus.NaoEscolheu)
            Next
        End Using

        Return response
    End Function

    ''' <summary>
    ''' Loads the renewal through the entity constructor that takes a column and a value
    ''' (Fk_Matricula = matriculaId), with no school or year filter, and copies every field into the
    ''' DTO.
    ''' </summary>
    Public Function GetDadosEncEduParaRenovacao(matriculaId As Integer, parentesco As Integer) As DTORenovacaoMatricula
        Dim rm = New RenovacaoMatricula(RenovacaoMatricula.Columns.Fk_Matricula, matriculaId)
        Dim Renovacao = New DTORenovacaoMatricula(rm.Pk_RenovacaoMatricula, matriculaId, rm.AnoLectivo, rm.AnoTurma,
                                   rm.Transita, rm.Fk_EncarregadoEducacao,
                                   If(rm.TipoEE = 0, parentesco, rm.TipoEE), rm.NomeEE, rm.Morada,
                                   rm.IDCodigoPostal, rm.Telefone, rm.Telemovel, rm.IdTipoIdentificacao,
                                   rm.NumIdentificacao, rm.DataNascimento, rm.Sexo,
                                   CType(rm.EMRStatus, EMRStatus), rm.EMRDesc, rm.Lei, rm.Leii,
                                   rm.IDAreaCurricular, rm.AreaCurricularDesc,
                                   rm.MudarEscola, rm.MudarEscola1, rm.MudarEscola2, rm.MudarEscola3,
                                   rm.MudarEscola4, rm.CreatedOn, rm.ModifiedOn, rm.IdOfertaComplementar, rm.MudarEscola5,
                                   rm.TemIrmaosNasEscolasPretendidas, rm.NomeEscolaIrmaoFrequenta, rm.NomeIrmao,
                                   rm.AnoEscolaridadeIrmao, rm.IdadeIrmao, rm.MoralNaEscolaPretendida,
                                   rm.NomeMoralNaEscolaPretendida, rm.LEIEscolaPretendida, rm.LEIIEscolaPretendida,
                                   rm.Observacoes)


        Return Renovacao
    End Function

End Class


End Namespace
