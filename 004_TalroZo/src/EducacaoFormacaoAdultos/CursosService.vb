' Creates a class (Turma) record and then attaches its modules, chosen from fixed code lists keyed
' by a course name or type. Each public entry point first saves the class through
' EFAFactory.SaveTurma and uses the Id of the object that call returns. The Add… helpers only
' choose a code list. CriaModulosUC matches those codes against Modulo.CodigoDesignativo,
' CriaModulos matches them against Cursos_Ufcd.CodigoUFCD, and both write one TurmaModulo link per
' matched row. A course name outside the Select Case, or a code with no matching row, produces no
' link.
Imports InovarDal
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports InovarDal.DataAcessFactorys
Imports InovarDal.EFAOrmModel
Imports MilaLia.Core
Imports ServiceStack
Imports System.Web.HttpContext

Namespace EducacaoFormacaoAdultos
    Public Class CursosService

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The course name is passed in as a string and must equal one of the three literals below;
        ''' any other value still saves the class but adds no modules. Because turma is passed
        ''' ByVal, the object returned by SaveTurma replaces only the local parameter, so the
        ''' caller's variable keeps the object it passed in.
        ''' </summary>
        Public Sub CriaCursoCD(turma As InovarDal.EFAOrmModel.Turma, curso As String)
            turma = EFAFactory.SaveTurma(turma)

            Select Case curso
                Case "CCD - nível básico"
                    AddModulosCD_Basico(turma.Id)
                Case "CCD - nível intermédio"
                    AddModulosCD_Intermedio(turma.Id)
                Case "CCD - nível avançado"
                    AddModulosCD_Avancado(turma.Id)

            End Select

        End Sub

        ''' <summary>
        ''' Each level (basic, intermediate, advanced) maps to its own fixed code set. These codes
        ''' are looked up as Modulo.CodigoDesignativo values through CriaModulosUC, not as UFCD
        ''' codes.
        ''' </summary>
        Private Sub AddModulosCD_Basico(idTurma As Integer)
            Dim lCodUc As IEnumerable(Of String) = {"CD_B2_A", "CD_B2_B", "CD_B2_C", "CD_B2_D"}
            CriaModulosUC(lCodUc, idTurma)
        End Sub

        Private Sub AddModulosCD_Intermedio(ByVal idTurma As Integer)
            Dim lCodUc As IEnumerable(Of String) = {"CD_B3_A", "CD_B3_B", "CD_B3_C", "CD_B3_D"}
            CriaModulosUC(lCodUc, idTurma)
        End Sub

        Private Sub AddModulosCD_Avancado(ByVal idTurma As Integer)
            Dim lCodUc As IEnumerable(Of String) = {"CD_A_1", "CD_A_2", "CD_A_3", "CD_A_4", "CD_A_5"}
            CriaModulosUC(lCodUc, idTurma)
        End Sub

        ''' <summary>
        ''' Unlike CriaCursoCD, the course here comes from the saved class's IdTipologia. Modules
        ''' are added only when the object returned by SaveTurma still reports IsNew; otherwise this
        ''' method only saves the class.
        ''' </summary>
        Public Sub CriaCursoPPT(turma As InovarDal.EFAOrmModel.Turma)
            turma = EFAFactory.SaveTurma(turma)

            'Se for uma turma nova.
            If turma.IsNew Then
                ' Curso is loaded from the tipologia id, and its Designacao chooses the code list.
                ' A designation not listed below leaves the class without modules.
                Dim c As New Curso(turma.IdTipologia)

                Select Case c.Designacao
                    Case "PPT - A1"
                        AddModPPTA1(turma.Id)
                    Case "PPT - A2"
                        AddModPPTA2(turma.Id)
                    Case "PPT - B1"
                        AddModPPTB1(turma.Id)
                    Case "PPT - B2"
                        AddModPPTB2(turma.Id)

                    Case "B1+2 - PFOL"
                        AddModB12PFOL(turma.Id)
                    Case "A1+2 - PFOL"
                        AddModA12PFOL(turma.Id)
                    Case "B1 - PLA"
                        AddModB1PFOL(turma.Id)
                    Case "B2 - PLA"
                        AddModB2PFOL(turma.Id)
                    Case "A1 - PLA"
                        AddModA1PFOL(turma.Id)
                    Case "A2 - PLA"
                        AddModA2PFOL(turma.Id)
                    Case "B1+2 - PLA"
                        AddModB12PLA(turma.Id)
                    Case "A1+2 - PLA"
                        AddModA12PLA(turma.Id)
                    Case "AFCB"
                        AddModAFCB(turma.Id)
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Each helper only fixes the UFCD code list for one designation and hands it to
        ''' CriaModulos with the class id. Lists share codes: the B1+2 list is the union of the
        ''' three B1 codes and the two B2 codes, five in all.
        ''' </summary>
        Private Sub AddModPPTA1(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6452", "6453", "6454"}
            CriaModulos(lUFCD, idTurma)
        End Sub
        Private Sub AddModPPTA2(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6455", "6456", "6457"}
            CriaModulos(lUFCD, idTurma)
        End Sub
        Private Sub AddModPPTB1(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6397UI", "6398UI", "6399UI"}
            CriaModulos(lUFCD, idTurma)
        End Sub
        Private Sub AddModPPTB2(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6400UI", "6401UI"}
            CriaModulos(lUFCD, idTurma)
        End Sub

        Private Sub AddModB12PFOL(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6397UI", "6398UI", "6399UI", "6400UI", "6401UI"}
            CriaModulos(lUFCD, idTurma)
        End Sub

        ''' <summary>
        ''' The single-level PLA designations (B1, B2, A1, A2), handled by these *PFOL helpers,
        ''' reuse the matching PPT list plus code 10647. For example, B2 gives 6400UI, 6401UI and
        ''' 10647.
        ''' </summary>
        Private Sub AddModB2PFOL(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6400UI", "6401UI", "10647"}
            CriaModulos(lUFCD, idTurma)

        End Sub

        Private Sub AddModB1PFOL(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6397UI", "6398UI", "6399UI", "10647"}
            CriaModulos(lUFCD, idTurma)
        End Sub

        Private Sub AddModA12PFOL(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6452", "6453", "6454", "6455", "6456", "6456", "6457"}
            CriaModulos(lUFCD, idTurma)
        End Sub

        Private Sub AddModA2PFOL(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6455", "6456", "6457", "10647"}
            CriaModulos(lUFCD, idTurma)
        End Sub
        Private Sub AddModA1PFOL(idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6452", "6453", "6454", "10647"}
            CriaModulos(lUFCD, idTurma)
        End Sub
        ''' <summary>
        ''' The combined PLA lists are the combined B1+2 and A1+2 lists with 10647 appended.
        ''' </summary>
        Private Sub AddModB12PLA(idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6397UI", "6398UI", "6399UI", "6400UI", "6401UI", "10647"}
            CriaModulos(lUFCD, idTurma)
        End Sub
        Private Sub AddModA12PLA(idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6452", "6453", "6454", "6455", "6456", "6456", "6457", "10647"}
            CriaModulos(lUFCD, idTurma)
        End Sub

        Private Sub AddModAFCB(ByVal idTurma As Integer)
            Dim lUFCD As IEnumerable(Of String) = {"6737", "6738", "6739", "6740", "6741", "6742"}
            CriaModulos(lUFCD, idTurma)
        End Sub

        ''' <summary>
        ''' Loads every Modulo whose CodigoDesignativo is in the list with one IN query, then saves
        ''' one TurmaModulo per loaded row, setting IdModuloEscolar. A code that matches several
        ''' rows links all of them, and a code with no row is skipped silently.
        ''' </summary>
        Private Sub CriaModulosUC(lUC As IEnumerable(Of String), idTurma As Integer)
            Dim l As ModuloCollection = New ModuloCollection().Where(Modulo.Columns.CodigoDesignativo, SubSonic.Comparison.In, lUC).Load()
            For Each mEsc In l 'Estes modulos são criados com base no codigoDesginativo.

                Dim mStudent As New TurmaModulo() With {.IdModuloEscolar = mEsc.Pk_Modulo, .IdTurma = idTurma}
                EFAFactory.Save(mStudent)
            Next
        End Sub

        ''' <summary>
        ''' Follows the same pattern as CriaModulosUC but against Cursos_Ufcd.CodigoUFCD, filling
        ''' IdModuloUFCD instead of IdModuloEscolar. Since the filter is a set-membership test, a
        ''' code that appears twice in the list adds no extra links for the repeat.
        ''' </summary>
        Private Sub CriaModulos(lCodUfcd As IEnumerable(Of String), idTurma As Integer)
            Dim l As DALMISI.Cursos_UfcdCollection = New DALMISI.Cursos_UfcdCollection().Where(DALMISI.Cursos_Ufcd.Columns.CodigoUFCD, SubSonic.Comparison.In, lCodUfcd).Load()
            For Each mUfdc In l

                Dim mStudent As New TurmaModulo() With {.IdModuloUFCD = mUfdc.Pk_Curso_Ufcd, .IdTurma = idTurma}
                EFAFactory.Save(mStudent)
            Next
        End Sub
    End Class
End Namespace
